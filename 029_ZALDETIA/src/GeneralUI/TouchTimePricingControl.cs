/*
 * Hosts an editable grid of touch-time rows for one service line item or, when there is none, for
 * quote-level preferences, and keeps per-row and summary pricing current as the user edits.
 * Initialize loads the component, service and problem lists, rate types, crew sizes, skill levels
 * and reason codes from configuration and the data layer. It then fills the grid from saved
 * records and prices each row through PricingShared. Cell edits, the add and delete menu items,
 * the two summary checkboxes and the LineQuantity setter all lead to UpdatePricing for a row and
 * UpdateTotalPricing for the totals, while the shared m_bLoading flag keeps the code's own cell
 * writes from re-entering the edit logic. ValidateData is meant to run before SaveData, which
 * rebuilds the saved touch-time list from the grid and hands the totals back to the line item.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Documents;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using WeltaRia;
using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Initialize has to be called before the grid is shown or edited, because the handlers read
    /// m_oAppObject and m_oTTConfig and only Initialize sets them.
    /// </summary>
    public class TouchTimePricingControl : UserControl
    {
        /// <summary>
        /// Indexes of rows that last failed validation. The grid's error icon is cleared after an
        /// edit only once this list is empty.
        /// </summary>
        private List<int> m_lErrorRows = new List<int>();
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "SeldaVex.chm";
        private const string HELP_FILE_TOPIC = "SeldaVex/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        /// <summary>
        /// When false, chkCompleteAll_CheckedChanged leaves the rows' Complete cells alone. Code
        /// that sets chkCompleteAll from the rows clears this flag first, so the checkbox can
        /// mirror the grid without writing back to it. The handler sets the flag to true again at
        /// the end of each run.
        /// </summary>
        private bool m_bUpdateCompleteGridCheckBox;
        /// <summary>
        /// Line item being edited. When it is null, rows are read from and saved to quote-level
        /// touch-time preferences instead.
        /// </summary>
        private clsLineItem m_oServiceLI;
        private clsApplicationObject m_oAppObject;
        private ZALDETIA.ApplicationConfiguration.TouchTimeConfiguration m_oTTConfig;
        private bool m_bKeepDealerPricing;
        private bool m_bKeepCustomerPricing;
        private bool m_bReadOnly;
        /// <summary>
        /// Text of the cell when editing began, or after the last accepted change. CellValueChanged
        /// compares against it so that a row is repriced only when the value really differs.
        /// </summary>
        private string m_sValueBeforeEdit;
        /// <summary>
        /// Filled only when reason codes are enabled in configuration; otherwise it stays null and
        /// the reason code column is hidden.
        /// </summary>
        private ReasonCodeList m_lReasonCodes;
        /// <summary>
        /// Passed unchanged to the data layer and to PricingShared.
        /// </summary>
        private int m_iLicenseID;
        /// <summary>
        /// Full lookup lists, loaded once. With filtering on, each list has a blank entry with ID 0
        /// at index 0.
        /// </summary>
        private TouchTimeDataList m_lstServices;
        private TouchTimeDataList m_lstProblems;
        private TouchTimeDataList m_lstComponents;
        private clsQuotation m_oQuote;
        /// <summary>
        /// When set and a quote is present, rows load from the quote's touch-time preferences even
        /// if a line item is also given.
        /// </summary>
        private bool m_bApplyTouchTimePrefs;
        /// <summary>
        /// Sum of the charged rows' total cost divided by the line quantity, so a per-unit figure.
        /// m_fTotalExtendedCost holds the undivided sum. UpdateTotalPricing sets both, and SaveData
        /// passes both on.
        /// </summary>
        private float m_fTotalCost;
        private float m_fTotalExtendedCost;
        /// <summary>
        /// Line item quantity rounded down to a whole number. It is used both for pricing and to
        /// divide the extended cost.
        /// </summary>
        private int m_iLineQuantity;
        /// <summary>
        /// True while the code itself is writing cells or checkboxes. CellValueChanged and
        /// chkSkipPricing_CheckedChanged do nothing while it is set, which prevents recursive
        /// repricing.
        /// </summary>
        private bool m_bLoading;

        private System.ComponentModel.IContainer components;
        private GroupBox gbxTouchTimes;
        private CheckBox chkSkipPricing;
        private DataGridView dgvTouchTimes;
        private MenuStrip menuStrip;
        private ToolStripMenuItem mnuAdd;
        private ToolStripMenuItem mnuDelete;
        private ErrorProvider errorProvider;
        private Panel pnlBottom;
        private Panel pnlTotalTime;
        private TextBox txtTotalTime;
        private Label lblTotalTime;
        private Panel pnlTotalCost;
        private TextBox txtTotalCost;
        private Label ltlTotalCost;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private CheckBox chkCompleteAll;
        private Panel panel1;
        private Label lblRemainingTime;
        private TextBox txtRemainingTime;
        private DataGridViewComboBoxColumn colProblem;
        private DataGridViewComboBoxColumn colComponent;
        private DataGridViewComboBoxColumn colService;
        private DataGridViewComboBoxColumn colReasonCode;
        private DataGridViewComboBoxColumn colType;
        private DataGridViewCheckBoxColumn colNoCharge;
        private DataGridViewComboBoxColumn colCrewSize;
        private DataGridViewComboBoxColumn colSkillLevel;
        private DataGridViewTextBoxColumn colQty;
        private DataGridViewCheckBoxColumn colMultByLineQty;
        private DataGridViewTextBoxColumn colTime;
        private DataGridViewCheckBoxColumn colComplete;
        private DataGridViewTextBoxColumn colCost;
        private DataGridViewTextBoxColumn colTotalTime;
        private DataGridViewTextBoxColumn colTotalCost;

        /// <summary>
        /// Holds m_bLoading during designer setup so that events raised while the controls are
        /// built are ignored. It then attaches the help file topic to this control so help can be
        /// shown from it.
        /// </summary>
        public TouchTimePricingControl()
        {
            m_bLoading = true;
			InitializeComponent();            
            hpHelpProvider = new HelpProvider();
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            m_bLoading = false;
            m_bUpdateCompleteGridCheckBox = false;
        }

        /// <summary>
        /// Stores the context and settings, then builds the grid. m_bLoading stays set for the
        /// whole call so that cell writes made during loading are not treated as edits. The line
        /// quantity is rounded down: a quantity of 3.9 prices as 3, and with no line item the
        /// quantity is 1. showSummaryPanel only hides or shows the totals panel; totals are
        /// computed either way.
        /// </summary>
        public void Initialize(clsLineItem ServiceLI, clsQuotation quote, clsApplicationObject AppObject, bool KeepDealerPricing, bool KeepCustomerPricing, bool ReadOnly, int licenseID, bool showSummaryPanel, bool applyTouchTimePrefs)
        {
            m_bLoading = true;
            m_oServiceLI = ServiceLI;
            m_oAppObject = AppObject;
            m_oTTConfig = AppObject.AppConfig.TouchTimeConfiguration;
            m_bKeepDealerPricing = KeepDealerPricing;
            m_bKeepCustomerPricing = KeepCustomerPricing;
            m_bReadOnly = ReadOnly;
            m_iLicenseID = licenseID;
            pnlBottom.Visible = showSummaryPanel;
            m_oQuote = quote;
            m_bApplyTouchTimePrefs = applyTouchTimePrefs;
            if (m_oServiceLI != null)
            {
                m_iLineQuantity = Convert.ToInt32(Math.Floor(m_oServiceLI.Quantity));
            }
            else
            {
                m_iLineQuantity = 1;
            }

            InitializeTouchTimes();
            m_bLoading = false;
        }

        /// <summary>
        /// Runs full validation and discards the message.
        /// </summary>
        public bool ValidateData()
        {
            string sErrMessage = null;
            return ValidateData(ref sErrMessage);
        }

        /// <summary>
        /// Checks every row with error display on and records each failing row index in
        /// m_lErrorRows. After each failure, errorMessage gets the grid's current error text. The
        /// ErrorProvider keeps one message for the grid, so with several bad rows the result holds
        /// the message from the last failing one. Returns true only when every row passes; an empty
        /// grid passes.
        /// </summary>
        public bool ValidateData(ref string errorMessage)
        {
            bool bSuccess = true;
            // Clearing first means rows fixed since the last run no longer show an error.
            errorProvider.Clear();
            m_lErrorRows.Clear();

            for (int i = 0; i < dgvTouchTimes.Rows.Count; i++)
            {
                if (ValidTouchTimeData(i, true) == false)
                {
                    bSuccess = false;
                    m_lErrorRows.Add(i);
                    errorMessage = errorProvider.GetError(dgvTouchTimes);
                }
            }
            return bSuccess;
        }

        /// <summary>
        /// Saves to the line item with no preferences object, so it suits callers that initialized
        /// the control with a line item.
        /// </summary>
        public void SaveData()
        {
            SaveData(null);
        }

        /// <summary>
        /// Rebuilds touch-time records from the grid, one per row in row order. With a line item,
        /// its TouchTimes list is emptied first and then refilled; without one, records are
        /// appended to oPreferences.TouchTimes. An empty cell leaves that field of the record at
        /// its default, except Complete, which becomes false. Finally the totals from the last
        /// UpdateTotalPricing are written back through PricingShared.
        /// </summary>
        public void SaveData(QuotingPreferences oPreferences)
        {
            if (m_oServiceLI != null)
            {
                m_oServiceLI.TouchTimes.Clear();
            }

            foreach (DataGridViewRow row in dgvTouchTimes.Rows)
            {
                LineItemTouchTime touchTime = new LineItemTouchTime();

                if (m_oServiceLI != null)
                {
                    touchTime.LineItemID = m_oServiceLI.LineItemID;
                }

                if (row.Cells[colComponent.Name].Value != null)
                {
                    touchTime.ComponentID = Convert.ToInt32(row.Cells[colComponent.Name].Value);
                }

                if (row.Cells[colService.Name].Value != null)
                {
                    touchTime.ServiceID = Convert.ToInt32(row.Cells[colService.Name].Value);
                }

                if (row.Cells[colProblem.Name].Value != null)
                {
                    touchTime.ProblemID = Convert.ToInt32(row.Cells[colProblem.Name].Value);
                }

                if (row.Cells[colType.Name].Value != null)
                {
                    // The rate type cell holds the enum name as text, so it is parsed back to the
                    // enum here.
                    touchTime.RateType = (TouchTimeRateType)Enum.Parse(typeof(TouchTimeRateType), row.Cells[colType.Name].Value.ToString());
                }

                if (row.Cells[colCrewSize.Name].Value != null)
                {
                    touchTime.CrewSize = Convert.ToInt32(row.Cells[colCrewSize.Name].Value);
                }

                if (row.Cells[colSkillLevel.Name].Value != null)
                {
                    touchTime.SkillLevel = Convert.ToInt32(row.Cells[colSkillLevel.Name].Value);
                }

                // The grid holds a reason code's display text, not its ID. The ID is recovered by
                // matching ToString output, and if no code matches, ReasonCodeID keeps its
                // default.
                if (row.Cells[colReasonCode.Name].Value != null)
                {
                    foreach (ReasonCode rc in m_lReasonCodes)
                    {
                        if (rc.ToString() == row.Cells[colReasonCode.Name].Value.ToString())
                        {
                            touchTime.ReasonCodeID = rc.ID;
                            break;
                        }
                    }
                }

                if (row.Cells[colQty.Name].Value != null)
                {
                    touchTime.Quantity = Convert.ToInt32(row.Cells[colQty.Name].Value);
                }

                if (row.Cells[colMultByLineQty.Name].Value != null)
                {
                    touchTime.MultiplyByLineQty = Convert.ToBoolean(row.Cells[colMultByLineQty.Name].Value);
                }

                if (row.Cells[colNoCharge.Name].Value != null)
                {
                    touchTime.NoCharge = Convert.ToBoolean(row.Cells[colNoCharge.Name].Value);
                }

                // TotalTime comes from the Tag, not the displayed value. UpdatePricing shows 0 for
                // a completed row but keeps the full time in the Tag, so a completed row whose
                // total is 90 still saves 90.
                if (row.Cells[colTotalTime.Name].Tag != null)
                {
                    touchTime.TotalTime = Convert.ToInt32(row.Cells[colTotalTime.Name].Tag);
                }
                if (row.Cells[colComplete.Index].Value != null)
                {
                    touchTime.Complete = Convert.ToBoolean(row.Cells[colComplete.Index].Value);
                }
                else
                {
                    touchTime.Complete = false;
                }
                if (m_oServiceLI != null)
                {
                    m_oServiceLI.TouchTimes.Add(touchTime);
                }
                else
                {
                    oPreferences.TouchTimes.Add(touchTime);
                }
            }

            // Uses the totals from the most recent UpdateTotalPricing; no repricing happens here.
            PricingShared.UpdateServiceLineTouchTimePricing(m_oServiceLI, m_fTotalCost, m_fTotalExtendedCost, m_bKeepDealerPricing, m_bKeepCustomerPricing);
        }

        /// <summary>
        /// Write-only. Rounds the new quantity down and reprices every row and the totals only if
        /// the whole number differs from the current one. Setting 2.2 and then 2.8 floors both to
        /// 2, so the second set does nothing.
        /// </summary>
        public float LineQuantity
        {
            set
            {
                int iValue = Convert.ToInt32(Math.Floor(value));
                if (iValue != m_iLineQuantity)
                {
                    m_iLineQuantity = iValue;
                    for (int i = 0; i < dgvTouchTimes.Rows.Count; i++)
                    {
                        UpdatePricing(i);
                    }
                    UpdateTotalPricing();
                }
            }
        }

        #region Private Methods

        /// <summary>
        /// Fills the column choice lists and then the rows; it runs from Initialize with m_bLoading
        /// set. Column order comes from configuration and dropdown sources from the data layer.
        /// Optional columns are hidden and made read-only when configuration gives them no options.
        /// Rows come from the quote's preferences when applyTouchTimePrefs is set and a quote
        /// exists, otherwise from the line item, otherwise from the quote.
        /// </summary>
        private void InitializeTouchTimes()
        {
            // Each entry's position in TouchTimesDisplayOrder becomes that column's DisplayIndex.
            // For example, the order services, components, problems puts service first, component
            // second and problem third. An entry of any other kind still uses up a position.
            if (m_oAppObject.AppConfig.TouchTimeConfiguration.TouchTimesDisplayOrder.Count > 0)
            {
                int i = 0;
                foreach (TouchTimesContext section in m_oAppObject.AppConfig.TouchTimeConfiguration.TouchTimesDisplayOrder)
                {
                    switch (section)
                    {
                        case TouchTimesContext.TouchTimeComponents:
                            colComponent.DisplayIndex = i;
                            break;
                        case TouchTimesContext.TouchTimeProblems:
                            colProblem.DisplayIndex = i;
                            break;
                        case TouchTimesContext.TouchTimeServices:
                            colService.DisplayIndex = i;
                            break;
                    }
                    i++;
                }
            }
            m_lstComponents = m_oAppObject.DataAccess.GetAllTouchTimeData(TouchTimesContext.TouchTimeComponents, m_iLicenseID);

            if (m_lstComponents != null)
            {
                // With filtering on, a blank entry with ID 0 is put first so a row can hold
                // "nothing chosen" as a real value. The filter methods always keep this entry, and
                // because it is a value, a row showing it passes the not-empty checks in
                // ValidTouchTimeData.
                if (m_oAppObject.AppConfig.TouchTimeConfiguration.FilterTouchTimes)
                {
                    m_lstComponents.Insert(0, CreateNullTouchTime());
                }

                // Cells store the ID and show the Name, so cell values for these three columns are
                // IDs.
                colComponent.DataSource = m_lstComponents;
                colComponent.DisplayMember = "Name";
                colComponent.ValueMember = "ID";
            }

            m_lstServices = m_oAppObject.DataAccess.GetAllTouchTimeData(TouchTimesContext.TouchTimeServices, m_iLicenseID);
            if (m_lstServices != null)
            {
                if (m_oAppObject.AppConfig.TouchTimeConfiguration.FilterTouchTimes)
                {
                    m_lstServices.Insert(0, CreateNullTouchTime());
                }

                colService.DataSource = m_lstServices;
                colService.DisplayMember = "Name";
                colService.ValueMember = "ID";
            }

            m_lstProblems = m_oAppObject.DataAccess.GetAllTouchTimeData(TouchTimesContext.TouchTimeProblems, m_iLicenseID);
            if (m_lstProblems != null)
            {
                if (m_oAppObject.AppConfig.TouchTimeConfiguration.FilterTouchTimes)
                {
                    m_lstProblems.Insert(0, CreateNullTouchTime());
                }

                colProblem.DataSource = m_lstProblems;
                colProblem.DisplayMember = "Name";
                colProblem.ValueMember = "ID";
            }

            // Rate types are listed as enum names, and a type repeated in configuration is added
            // once. With no configured rate types the column is hidden, and rows price with the
            // Direct default set in UpdatePricing.
            if (m_oTTConfig.RateTypes.Count > 0)
            {
                foreach (int iRateType in m_oTTConfig.RateTypes)
                {
                    TouchTimeRateType type = (TouchTimeRateType)iRateType;
                    if (colType.Items.Contains(type.ToString()) == false)
                    {
                        colType.Items.Add(type.ToString());
                    }
                }
            }
            else
            {
                colType.ReadOnly = true;
                colType.Visible = false;
            }

            // Crew sizes and skill levels are listed as text, so saved integers are converted to
            // strings before being matched against them.
            if (m_oTTConfig.CrewSizes.Count > 0)
            {
                foreach (int iSize in m_oTTConfig.CrewSizes)
                {
                    colCrewSize.Items.Add(iSize.ToString());
                }
            }
            else
            {
                colCrewSize.ReadOnly = true;
                colCrewSize.Visible = false;
            }

            if (m_oTTConfig.SkillLevels.Count > 0)
            {
                foreach (int iLevel in m_oTTConfig.SkillLevels)
                {
                    colSkillLevel.Items.Add(iLevel.ToString());
                }
            }
            else
            {
                colSkillLevel.ReadOnly = true;
                colSkillLevel.Visible = false;
            }

            // Per-row cost is hidden for part lines; skip pricing is also disabled for them
            // further down.
            if (m_oServiceLI != null && m_oServiceLI.Installable == Installable.Part)
            {
                colCost.Visible = false;
            }

            if (m_oTTConfig.UseReasonCodes)
            {
                // Codes are listed by their ToString text, which SaveData later matches to recover
                // the ID.
                m_lReasonCodes = m_oAppObject.DataAccess.GetReasonCodes(true, false, false, false, true, false);
                foreach (ReasonCode code in m_lReasonCodes)
                {
                    colReasonCode.Items.Add(code.ToString());
                }
            }
            else
            {
                colReasonCode.ReadOnly = true;
                colReasonCode.Visible = false;
            }

            //Load up existing records
            LineItemTouchTimeList touchTimeList = new LineItemTouchTimeList();

            bool bIsOnQuote = false;
            // bIsOnQuote marks records that come from quote preferences; only those are checked
            // against the loaded lists before being shown.
            if (m_bApplyTouchTimePrefs && m_oQuote != null)
            {
                touchTimeList = m_oQuote.TouchTimePreferences;
                bIsOnQuote = true;
            }
            else if (m_oServiceLI != null)
            {
                touchTimeList = m_oServiceLI.TouchTimes;
            }
            else if (m_oQuote != null)
            {
                //If there is no line item use quote preferences
                touchTimeList = m_oQuote.TouchTimePreferences;
                bIsOnQuote = true;
            }


            foreach (LineItemTouchTime touchTime in touchTimeList)
            {
                // only insert the saved touch time if it is present in the list
                m_bLoading = true;
                // A quote preference record is shown only if its component, service and problem
                // are all set and still exist in the loaded lists. Line item records are always
                // shown.
                if (bIsOnQuote == false || RecordsExist(touchTime))
                {
                    int iRow = dgvTouchTimes.Rows.Add();
                    DataGridViewRow newRow = dgvTouchTimes.Rows[iRow];

                    // IDs of 0 or less are not written, so those cells show as unselected.
                    if (touchTime.ComponentID > 0)
                    {
                        newRow.Cells[colComponent.Name].Value = touchTime.ComponentID;
                    }
                    if (touchTime.ServiceID > 0)
                    {
                        newRow.Cells[colService.Name].Value = touchTime.ServiceID;
                    }
                    if (touchTime.ProblemID > 0)
                    {
                        newRow.Cells[colProblem.Name].Value = touchTime.ProblemID;
                    }

                    if (touchTime.CrewSize > 0)
                    {
                        newRow.Cells[colCrewSize.Name].Value = touchTime.CrewSize.ToString();
                    }
                    if (touchTime.SkillLevel > 0)
                    {
                        newRow.Cells[colSkillLevel.Name].Value = touchTime.SkillLevel.ToString();
                    }
                    // A saved rate type that is no longer configured falls back to the first
                    // configured type. With no types, the cell stays empty.
                    if (colType.Items.Contains(touchTime.RateType.ToString()))
                    {
                        newRow.Cells[colType.Name].Value = touchTime.RateType.ToString();
                    }
                    else
                    {
                        if (colType.Items.Count > 0)
                        {
                            newRow.Cells[colType.Name].Value = colType.Items[0];
                        }
                    }

                    // Replaces the value set above: a saved crew size of 0, or one not in the
                    // list, becomes the first listed size.
                    if (touchTime.CrewSize > 0 && colCrewSize.Items.Contains(touchTime.CrewSize.ToString()))
                    {
                        newRow.Cells[colCrewSize.Name].Value = touchTime.CrewSize.ToString();
                    }
                    else
                    {
                        if (colCrewSize.Items.Count > 0)
                        {
                            newRow.Cells[colCrewSize.Name].Value = colCrewSize.Items[0];
                        }
                    }

                    if (touchTime.SkillLevel > 0 && colSkillLevel.Items.Contains(touchTime.SkillLevel.ToString()))
                    {
                        newRow.Cells[colSkillLevel.Name].Value = touchTime.SkillLevel.ToString();
                    }
                    else
                    {
                        if (colSkillLevel.Items.Count > 0)
                        {
                            newRow.Cells[colSkillLevel.Name].Value = colSkillLevel.Items[0];
                        }
                    }

                    // A saved ReasonCodeID of 0 or less defaults to the first code. An ID with no
                    // matching code leaves the cell empty.
                    if (m_oTTConfig.UseReasonCodes && m_lReasonCodes != null)
                    {
                        if (touchTime.ReasonCodeID > 0)
                        {
                            foreach (ReasonCode rc in m_lReasonCodes)
                            {
                                if (rc.ID == touchTime.ReasonCodeID)
                                {
                                    newRow.Cells[colReasonCode.Name].Value = rc.ToString();
                                    break;
                                }
                            }
                        }
                        else
                        {
                            if (colReasonCode.Items.Count > 0)
                            {
                                newRow.Cells[colReasonCode.Name].Value = colReasonCode.Items[0];
                            }
                        }
                    }


                    newRow.Cells[colQty.Index].Value = touchTime.Quantity;
                    newRow.Cells[colMultByLineQty.Index].Value = touchTime.MultiplyByLineQty;
                    newRow.Cells[colNoCharge.Index].Value = touchTime.NoCharge;
                    newRow.Cells[colComplete.Index].Value = touchTime.Complete;
                    // The loading flag is cleared before pricing. UpdatePricing sets and clears it
                    // again around its own writes, and the next pass of the loop sets it again.
                    m_bLoading = false;
                    UpdatePricing(iRow);
                }
            }

            // Skip pricing cannot be toggled by the user when either price is kept or the line is
            // a part. UpdateTotalPricing still sets its checked state.
            if (m_bKeepDealerPricing || m_bKeepCustomerPricing || (m_oServiceLI != null && m_oServiceLI.Installable == Installable.Part))
            {
                chkSkipPricing.Enabled = false;
            }

            m_bLoading = false;
            // Totals and the complete-all checkbox are set once, after all rows are in.
            // m_bUpdateCompleteGridCheckBox is still false from the constructor here, so setting
            // chkCompleteAll does not push its value to the rows; the flag is turned on only
            // afterwards.
            UpdateTotalPricing();
            chkCompleteAll.Checked = IsCompleteAllCheck();
            m_bUpdateCompleteGridCheckBox = true;
        }

        /// <summary>
        /// True only when all three IDs are positive and each is found in its loaded list. A single
        /// zero or unknown ID rejects the record.
        /// </summary>
        private bool RecordsExist(LineItemTouchTime touchTime)
        {
            if (touchTime.ComponentID > 0 && m_lstComponents.ContainsID(touchTime.ComponentID) &&
                touchTime.ServiceID > 0 && m_lstServices.ContainsID(touchTime.ServiceID) &&
                touchTime.ProblemID > 0 && m_lstProblems.ContainsID(touchTime.ProblemID))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Blank choice with ID 0 and an empty name, placed first in each lookup list when
        /// filtering is on.
        /// </summary>
        private TouchTimeData CreateNullTouchTime()
        {
            TouchTimeData touchTimeData = new TouchTimeData();
            touchTimeData.ID = 0;
            touchTimeData.Name = String.Empty;
            return touchTimeData;
        }

        /// <summary>
        /// Checks one row and stops at the first problem, so only one message is shown at a time.
        /// Component, service and problem are always required. Rate type and crew size are required
        /// only when their lists have entries, and a reason code only when reason codes are used
        /// and listed; skill level is not checked. An index past the last row returns false, and
        /// DisplayError decides whether the message is written to the ErrorProvider.
        /// </summary>
        private bool ValidTouchTimeData(int RowIndex, bool DisplayError)
        {
            if (dgvTouchTimes.Rows.Count > RowIndex)
            {
                DataGridViewRow newRow = dgvTouchTimes.Rows[RowIndex];
                if (newRow.Cells[colComponent.Name].Value == null)
                {
                    if (DisplayError)
                    {
                        errorProvider.SetError(dgvTouchTimes, "All touch times must have an option selected for '" + colComponent.HeaderText + "'.");
                    }
                    return false;
                }

                if (newRow.Cells[colService.Name].Value == null)
                {
                    if (DisplayError)
                    {
                        errorProvider.SetError(dgvTouchTimes, "All touch times must have an option selected for '" + colService.HeaderText + "'.");
                    }
                    return false;
                }

                if (newRow.Cells[colProblem.Name].Value == null)
                {
                    if (DisplayError)
                    {
                        errorProvider.SetError(dgvTouchTimes, "All touch times must have an option selected for '" + colProblem.HeaderText + "'.");
                    }
                    return false;
                }

                if (newRow.Cells[colType.Name].Value == null && colType.Items.Count > 0)
                {
                    if (DisplayError)
                    {
                        errorProvider.SetError(dgvTouchTimes, "All touch times must have an option selected for '" + colType.HeaderText + "'.");
                    }
                    return false;
                }

                if (newRow.Cells[colCrewSize.Name].Value == null && colCrewSize.Items.Count > 0)
                {
                    if (DisplayError)
                    {
                        errorProvider.SetError(dgvTouchTimes, "All touch times must have an option selected for '" + colCrewSize.HeaderText + "'.");
                    }
                    return false;
                }

                if (m_oTTConfig.UseReasonCodes && newRow.Cells[colReasonCode.Name].Value == null && colReasonCode.Items.Count > 0)
                {
                    if (DisplayError)
                    {
                        errorProvider.SetError(dgvTouchTimes, "All touch times must have an option selected for '" + colReasonCode.HeaderText + "'.");
                    }
                    return false;
                }

                // Quantity must parse as an int of at least 1. For example, "3" passes, while "0",
                // "-2", "2.5" and an empty cell all fail.
                Boolean bInvalidQty = false;
                if (newRow.Cells[colQty.Name].Value == null)
                {
                    bInvalidQty = true;
                }
                else
                {
                    int iValue;
                    if (int.TryParse(newRow.Cells[colQty.Name].Value.ToString(), out iValue))
                    {
                        if (iValue < 1)
                        {
                            bInvalidQty = true;
                        }
                    }
                    else
                    {
                        bInvalidQty = true;
                    }
                }

                if (bInvalidQty)
                {
                    errorProvider.SetError(dgvTouchTimes, GeneralUIResources.Strings.TouchTimeQuantityMustBeAPositiveInteger);
                    return false;
                }

                //check for unique values
                foreach (DataGridViewRow tmpRow in dgvTouchTimes.Rows)
                {
                    if (tmpRow != newRow &&
                        tmpRow.Cells[colComponent.Name].Value != null && tmpRow.Cells[colService.Name].Value != null && tmpRow.Cells[colProblem.Name].Value != null &&
                        newRow.Cells[colComponent.Name].Value.ToString() == tmpRow.Cells[colComponent.Name].Value.ToString() &&
                        newRow.Cells[colService.Name].Value.ToString() == tmpRow.Cells[colService.Name].Value.ToString() &&
                        newRow.Cells[colProblem.Name].Value.ToString() == tmpRow.Cells[colProblem.Name].Value.ToString())
                    {
                        if (DisplayError)
                        {
                            errorProvider.SetError(dgvTouchTimes, "Touch Time problem, component, and service must be unique.");
                        }
                        return false;
                    }

                }
            }
            else
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Reads the row straight from the cells. Empty cells convert to 0 or false; a row whose
        /// quantity text is not a whole number is left unpriced.
        /// </summary>
        private void UpdatePricing(int RowIndex)
        {
            // A null quantity passes this check and prices as 0. Text that is not a whole number
            // returns before any cell is touched, so the row keeps its previous time and cost.
            int iQty;
            object oQty = dgvTouchTimes.Rows[RowIndex].Cells[colQty.Name].Value;
            if (oQty != null && !int.TryParse(oQty.ToString(), out iQty))
            {
                return;
            }

            // Set while the calculated values are written so that CellValueChanged ignores these
            // writes.
            m_bLoading = true;
            DataGridViewRow currentRow = dgvTouchTimes.Rows[RowIndex];

            // Empty cells convert to 0 or false here, because Convert treats null that way; a
            // fresh row with nothing chosen is priced with IDs of 0.
            LineItemTouchTime touchTime = new LineItemTouchTime();
            touchTime.ComponentID = Convert.ToInt32(currentRow.Cells[colComponent.Name].Value);
            touchTime.ServiceID = Convert.ToInt32(currentRow.Cells[colService.Name].Value);
            touchTime.ProblemID = Convert.ToInt32(currentRow.Cells[colProblem.Name].Value);
            touchTime.Quantity = Convert.ToInt32(currentRow.Cells[colQty.Name].Value);
            touchTime.MultiplyByLineQty = Convert.ToBoolean(currentRow.Cells[colMultByLineQty.Name].Value);
            touchTime.NoCharge = Convert.ToBoolean(currentRow.Cells[colNoCharge.Name].Value);
            touchTime.CrewSize = Convert.ToInt32(currentRow.Cells[colCrewSize.Name].Value);
            touchTime.RateType = TouchTimeRateType.Direct; //This is the default value
            // Without configured rate types, or with an empty cell, the Direct default above
            // stays. The name is parsed ignoring case.
            if (colType.Items.Count > 0 && currentRow.Cells[colType.Name].Value != null)
            {
                touchTime.RateType = ((TouchTimeRateType)Enum.Parse(typeof(TouchTimeRateType), currentRow.Cells[colType.Name].Value.ToString(), true));
            }

            int iTime;
            int iTotalTime;
            float fCost;
            float fTotalCost;
            // PricingShared fills the row's time, cost and their totals from the line quantity,
            // the line item and this temporary record; the four results are written to the
            // read-only columns.
            PricingShared.CalculateTouchTimePricing(m_oAppObject, m_iLicenseID, m_iLineQuantity, m_oServiceLI, touchTime, out fCost, out fTotalCost, out iTime, out iTotalTime);
            currentRow.Cells[colTime.Name].Value = iTime;
            currentRow.Cells[colTotalTime.Name].Value = iTotalTime;
            currentRow.Cells[colCost.Name].Value = fCost;
            currentRow.Cells[colTotalCost.Name].Value = fTotalCost;

            m_bLoading = false;

            // For a completed row the Total Time column shows 0, so completed work drops out of
            // the remaining time, while the Tag always keeps the real total for SaveData. For
            // example, with a total of 120 and Complete checked, the cell shows "0" and the Tag
            // holds "120".
            if (Convert.ToBoolean(currentRow.Cells[colComplete.Index].Value) == true)
            {
                currentRow.Cells[colTotalTime.Index].Value = 0.ToString();
            }
            else
            {
                currentRow.Cells[colTotalTime.Index].Value = iTotalTime.ToString();
            }

            currentRow.Cells[colTotalTime.Index].Tag = iTotalTime.ToString();            
        }

        /// <summary>
        /// Narrows the component choices to those the data layer relates to the given problem and
        /// service. When both IDs are 0 or less, the same list instance is returned unchanged.
        /// Otherwise a new list holds the blank entry plus each related component, in original
        /// order.
        /// </summary>
        private TouchTimeDataList CreateFilteredComponentList(TouchTimeDataList components, int problemID, int serviceID)
        {
            if (problemID > 0 || serviceID > 0)
            {
                TouchTimeDataList filteredComponents = new TouchTimeDataList();
                List<int> componentIDs = m_oAppObject.DataAccess.GetTouchTimeComponentRelationships(serviceID, problemID);
                foreach (TouchTimeData component in components)
                {
                    if (component.ID == 0 || componentIDs.Contains(component.ID))
                    {
                        filteredComponents.Add(component);
                    }
                }
                return filteredComponents;
            }
            return components;
        }

        /// <summary>
        /// Same narrowing for services, by problem and component. The blank ID 0 entry is always
        /// kept.
        /// </summary>
        private TouchTimeDataList CreateFilteredServiceList(TouchTimeDataList service, int problemID, int componentID)
        {
            if (problemID > 0 || componentID > 0)
            {
                TouchTimeDataList filteredService = new TouchTimeDataList();
                List<int> serviceIDs = m_oAppObject.DataAccess.GetTouchTimeServiceRelationships(problemID, componentID);
                foreach (TouchTimeData serviceType in service)
                {
                    if (serviceType.ID == 0 || serviceIDs.Contains(serviceType.ID))
                    {
                        filteredService.Add(serviceType);
                    }
                }
                return filteredService;
            }
            return service;
        }

        /// <summary>
        /// Same narrowing for problems, by component and service. When neither ID is positive, the
        /// full list comes back.
        /// </summary>
        private TouchTimeDataList CreateFilteredProblemList(TouchTimeDataList problems, int componentID, int serviceID)
        {
            if (componentID > 0 || serviceID > 0)
            {
                TouchTimeDataList filteredProblems = new TouchTimeDataList();
                List<int> problemIDs = m_oAppObject.DataAccess.GetTouchTimeProblemRelationships(serviceID, componentID);
                foreach (TouchTimeData problem in problems)
                {
                    if (problem.ID == 0 || problemIDs.Contains(problem.ID))
                    {
                        filteredProblems.Add(problem);
                    }
                }
                return filteredProblems;
            }
            return problems;
        }

        /// <summary>
        /// Recomputes the summary from the cells alone, without calling PricingShared. Total time
        /// adds each row's Time column. Remaining time adds the Total Time cell of each row not
        /// marked complete, and UpdatePricing already shows that cell as 0 for completed rows. Cost
        /// sums only rows not marked no charge. For example, with line quantity 2 and rows of total
        /// cost 40 and 20 where the second is no charge, the extended cost is 40, the per-unit cost
        /// is 20, and skip pricing ends up unchecked.
        /// </summary>
        private void UpdateTotalPricing()
        {
            m_bLoading = true;
            Boolean bNoCharge = true;
            int iTotalTime = 0;
            float fTotalCost = 0;
            float fTotalExtendedCost = 0;
            int iRemainingTime = 0;

            foreach (DataGridViewRow row in dgvTouchTimes.Rows)
            {
                int iTime = Convert.ToInt32(row.Cells[colTotalTime.Index].Value);
                float fCost = Convert.ToSingle(row.Cells[colTotalCost.Index].Value);
                bool bRowNoCharge = Convert.ToBoolean(row.Cells[colNoCharge.Index].Value);
                int iIndividualTime = Convert.ToInt32(row.Cells[colTime.Index].Value);

                iTotalTime += iIndividualTime;

                // A DBNull or false Complete value counts as not complete.
                if (row.Cells[colComplete.Index].Value==DBNull.Value
                    ||  Convert.ToBoolean(row.Cells[colComplete.Index].Value) == false)
                {
                    iRemainingTime += iTime;
                }

                if (bRowNoCharge == false)
                {
                    //There is at least 1 row which should be charged for
                    bNoCharge = false;
                    fTotalExtendedCost += fCost;
                    // Dividing by the line quantity gives the per-unit cost kept in m_fTotalCost.
                    fTotalCost += fCost / m_iLineQuantity;
                }
            }

            txtTotalTime.Text = iTotalTime.ToString();
            txtRemainingTime.Text = iRemainingTime.ToString();
            m_fTotalCost = fTotalCost;
            m_fTotalExtendedCost = fTotalExtendedCost;
            txtTotalCost.Text = fTotalExtendedCost.ToString("c");

            // Skip pricing ends up checked exactly when every row is no charge; with no rows it
            // keeps its state. m_bLoading is set, so its handler does not rewrite the rows.
            if (dgvTouchTimes.Rows.Count > 0)
            {
                chkSkipPricing.Checked = bNoCharge;
            }
            m_bLoading = false;
        }

        /// <summary>
        /// Adds a row with defaults: the first rate type, crew size and skill level when listed, no
        /// charge copied from skip pricing, quantity 1, and multiply by line quantity on.
        /// Component, service and problem start empty, so the first price uses IDs of 0 and the row
        /// fails validation until they are chosen.
        /// </summary>
        private void mnuAdd_Click(object sender, EventArgs e)
        {
            m_bLoading = true;
            DataGridViewRow newRow = dgvTouchTimes.Rows[dgvTouchTimes.Rows.Add()];

            if (colType.Items.Count > 0)
            {
                newRow.Cells[colType.Name].Value = colType.Items[0];
            }
            if (colCrewSize.Items.Count > 0)
            {
                newRow.Cells[colCrewSize.Name].Value = colCrewSize.Items[0];
            }
            if (colSkillLevel.Items.Count > 0)
            {
                newRow.Cells[colSkillLevel.Name].Value = colSkillLevel.Items[0];
            }
            newRow.Cells[colNoCharge.Name].Value = chkSkipPricing.Checked;
            newRow.Cells[colQty.Name].Value = 1;
            newRow.Cells[colMultByLineQty.Name].Value = true;
            m_bLoading = false;
            UpdatePricing(newRow.Index);
            UpdateTotalPricing();
            // A new row is not complete, so a checked complete-all box is cleared. The flag is
            // turned off first so that clearing the box does not clear every row, and the handler
            // turns the flag back on. If the box was already clear, no change event fires, so the
            // flag is restored here instead.
            m_bUpdateCompleteGridCheckBox = false;
            if (chkCompleteAll.Checked)
            {
                chkCompleteAll.Checked = false;
            }
            else
            {
                m_bUpdateCompleteGridCheckBox = true;
            }
        }

        /// <summary>
        /// Removes the selected row; the grid allows only one selection. The menu item is enabled
        /// only after a row header click, and it is disabled again on entering any cell or when the
        /// grid empties. Totals and the complete-all box are then recomputed, the latter without
        /// writing back to the rows.
        /// </summary>
        private void mnuDelete_Click(object sender, EventArgs e)
        {
            if (dgvTouchTimes.SelectedRows.Count > 0)
            {
                dgvTouchTimes.Rows.Remove(dgvTouchTimes.SelectedRows[0]);
            }

            if (dgvTouchTimes.Rows.Count == 0)
            {
                mnuDelete.Enabled = false;
            }

            UpdateTotalPricing();
            m_bUpdateCompleteGridCheckBox = false;
            chkCompleteAll.Checked = IsCompleteAllCheck();
            m_bUpdateCompleteGridCheckBox = true;
        }

        private void dgvTouchTimes_CellEnter(object sender, DataGridViewCellEventArgs e)
        {
            // Entering a cell disables delete, so delete works only right after a row header is
            // clicked.
            mnuDelete.Enabled = false;
        }

        private void dgvTouchTimes_RowHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            mnuDelete.Enabled = true;
        }

        /// <summary>
        /// Records the starting value as text for the change test in CellValueChanged. With
        /// filtering on, editing one of the three lookup cells replaces that cell's own list with
        /// one narrowed by the row's other two selections, while the column's full list is left
        /// alone. For example, a row with service 5 and no problem gets a component list holding
        /// the blank entry plus the components related to service 5. Here the empty problem text
        /// fails to parse and counts as 0.
        /// </summary>
        private void dgvTouchTimes_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            m_sValueBeforeEdit = String.Empty;
            if (dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value != null)
            {
                m_sValueBeforeEdit = dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value.ToString();
            }

            if (m_oAppObject.AppConfig.TouchTimeConfiguration.FilterTouchTimes)
            {
                if (e.ColumnIndex == colComponent.Index)
                {
                    string sProblemID = string.Empty;
                    string sServiceID = string.Empty;

                    if (dgvTouchTimes[colProblem.Index, e.RowIndex].Value != null)
                    {
                        sProblemID = dgvTouchTimes[colProblem.Index, e.RowIndex].Value.ToString();
                    }
                    if (dgvTouchTimes[colService.Index, e.RowIndex].Value != null)
                    {
                        sServiceID = dgvTouchTimes[colService.Index, e.RowIndex].Value.ToString();
                    }

                    // Filtering happens only when at least one of the other two cells has a value;
                    // otherwise the cell keeps whatever list it already has.
                    if (sProblemID.Length > 0 || sServiceID.Length > 0)
                    {
                        int iProblemID = 0;
                        int iServiceID = 0;
                        int.TryParse(sProblemID, out iProblemID);
                        int.TryParse(sServiceID, out iServiceID);
                        ((DataGridViewComboBoxCell)dgvTouchTimes[e.ColumnIndex, e.RowIndex]).DataSource = CreateFilteredComponentList(m_lstComponents, iProblemID, iServiceID);
                    }
                }

                if (e.ColumnIndex == colProblem.Index)
                {
                    string sComponentID = string.Empty;
                    string sServiceID = string.Empty;

                    if (dgvTouchTimes[colComponent.Index, e.RowIndex].Value != null)
                    {
                        sComponentID = dgvTouchTimes[colComponent.Index, e.RowIndex].Value.ToString();
                    }
                    if (dgvTouchTimes[colService.Index, e.RowIndex].Value != null)
                    {
                        sServiceID = dgvTouchTimes[colService.Index, e.RowIndex].Value.ToString();
                    }

                    if (sComponentID.Length > 0 || sServiceID.Length > 0)
                    {
                        int iComponentID = 0;
                        int iServiceID = 0;
                        int.TryParse(sComponentID, out iComponentID);
                        int.TryParse(sServiceID, out iServiceID);
                        ((DataGridViewComboBoxCell)dgvTouchTimes[e.ColumnIndex, e.RowIndex]).DataSource = CreateFilteredProblemList(m_lstProblems, iComponentID, iServiceID);
                    }
                }

                if (e.ColumnIndex == colService.Index)
                {
                    string sComponentID = string.Empty;
                    string sProblemID = string.Empty;

                    if (dgvTouchTimes[colComponent.Index, e.RowIndex].Value != null)
                    {
                        sComponentID = dgvTouchTimes[colComponent.Index, e.RowIndex].Value.ToString();
                    }
                    if (dgvTouchTimes[colProblem.Index, e.RowIndex].Value != null)
                    {
                        sProblemID = dgvTouchTimes[colProblem.Index, e.RowIndex].Value.ToString();
                    }

                    if (sComponentID.Length > 0 || sProblemID.Length > 0)
                    {
                        int iComponentID = 0;
                        int iProblemID = 0;
                        int.TryParse(sComponentID, out iComponentID);
                        int.TryParse(sProblemID, out iProblemID);
                        ((DataGridViewComboBoxCell)dgvTouchTimes[e.ColumnIndex, e.RowIndex]).DataSource = CreateFilteredServiceList(m_lstServices, iProblemID, iComponentID);
                    }
                }
            }
        }

        /// <summary>
        /// Handling this event suppresses the grid's default error dialog. Only formatting errors,
        /// such as a stored value missing from a combo's current list, show a message; errors in
        /// other contexts are ignored.
        /// </summary>
        private void dgvTouchTimes_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            if (e.Context == DataGridViewDataErrorContexts.Formatting)
            {
                MessageBox.Show(GeneralUIResources.Strings.YourSelectionIsNoLongerValidPleaseSelectAValidValueFromTheDropDownList, GeneralUIResources.Strings.Error);
            }
        }

        /// <summary>
        /// Pushes the checkbox onto every row whose No Charge cell differs. Each write is made with
        /// m_bLoading set so CellValueChanged does not run, and the row is then repriced directly.
        /// Totals are recalculated once at the end; that sets the checkbox again from the rows
        /// under m_bLoading, so the handler does not loop.
        /// </summary>
        private void chkSkipPricing_CheckedChanged(object sender, EventArgs e)
        {
            if (!m_bLoading)
            {
                Boolean bValue = chkSkipPricing.Checked;

                // call update pricing for each row if any values have changed
                foreach (DataGridViewRow row in dgvTouchTimes.Rows)
                {
                    Boolean bRowValue = Convert.ToBoolean(row.Cells[colNoCharge.Name].Value);

                    if (bValue != bRowValue)
                    {
                        m_bLoading = true;
                        row.Cells[colNoCharge.Name].Value = bValue;
                        m_bLoading = false;
                        UpdatePricing(row.Index);
                    }
                }

                // Display Totals without updating Prices
                if (dgvTouchTimes.Rows.Count > 0)
                {
                    UpdateTotalPricing();
                }
            }
        }

        /// <summary>
        /// Commits checkbox and combo edits as soon as they change, so CellValueChanged fires
        /// without the user leaving the cell.
        /// </summary>
        private void dgvTouchTimes_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            if (dgvTouchTimes.IsCurrentCellDirty == true)
            {
                dgvTouchTimes.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        /// <summary>
        /// Main edit path, ignored while m_bLoading is set. When the value really changed, the row
        /// is validated without showing an error. A valid row is repriced, the totals are refreshed
        /// and the row is dropped from m_lErrorRows, with the error icon cleared once none remain.
        /// An invalid row is added to m_lErrorRows and keeps its old prices. A change in the
        /// Complete column also refreshes the complete-all checkbox.
        /// </summary>
        private void dgvTouchTimes_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (!m_bLoading)
            {
                DataGridViewCell oCell = dgvTouchTimes[e.ColumnIndex, e.RowIndex];

                //Added this because tab key doesn't commit the value or updates totals
                if (oCell.IsInEditMode && oCell.GetType() == typeof(DataGridViewComboBoxCell)
                    && dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value == null && dgvTouchTimes[e.ColumnIndex, e.RowIndex].FormattedValue != null)
                {
                    // A lookup cell still being edited may show text while its Value is empty. The
                    // item with that Name is found and its ID is stored as the Value, under
                    // m_bLoading, so the rest of this handler sees the selection.
                    if (e.ColumnIndex == dgvTouchTimes.Columns.IndexOf(colComponent) ||
                        e.ColumnIndex == dgvTouchTimes.Columns.IndexOf(colProblem) ||
                        e.ColumnIndex == dgvTouchTimes.Columns.IndexOf(colService))
                    {
                        foreach (TouchTimeData item in ((DataGridViewComboBoxColumn)dgvTouchTimes.Columns[e.ColumnIndex]).Items)
                        {
                            if (item.Name == dgvTouchTimes[e.ColumnIndex, e.RowIndex].FormattedValue.ToString())
                            {
                                m_bLoading = true;
                                dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value = item.ID;
                                m_bLoading = false;
                                break;
                            }
                        }
                    }
                }

                String sValueAfterEdit = String.Empty;
                if (dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value != null)
                {
                    sValueAfterEdit = dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value.ToString();
                }

                // Unchanged text, such as reselecting the same item, skips validation and pricing.
                // Otherwise the stored before value moves forward to the new text, because several
                // changes can happen during one edit.
                if (String.Compare(m_sValueBeforeEdit, sValueAfterEdit) != 0)
                {
                    m_sValueBeforeEdit = String.Empty;
                    if (dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value != null)
                    {
                        m_sValueBeforeEdit = dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value.ToString();
                    }

                    if (ValidTouchTimeData(e.RowIndex, false))
                    {
                        UpdatePricing(e.RowIndex);
                        UpdateTotalPricing();
                        if (m_lErrorRows.Contains(e.RowIndex))
                        {
                            m_lErrorRows.Remove(e.RowIndex);
                        }

                        if (m_lErrorRows.Count == 0)
                        {
                            errorProvider.Clear();
                        }
                    }
                    else
                    {
                        if (!m_lErrorRows.Contains(e.RowIndex))
                        {
                            m_lErrorRows.Add(e.RowIndex);
                        }
                    }
                }
                if (e.ColumnIndex == colComplete.Index)
                {
                    // Cleared so that the resulting change to chkCompleteAll does not write its
                    // value back to every row.
                    m_bUpdateCompleteGridCheckBox = false;
                    //When the check box is changed in the grid.  Setting chkCompleteAll.Checked to false if a single
                    //row is false, or true if all rows are set to relevant value.
                    chkCompleteAll.Checked = IsCompleteAllCheck();
                    m_bUpdateCompleteGridCheckBox = true;
                }
            }
        }

        private void dgvTouchTimes_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
        }

        /// <summary>
        /// Copies the checkbox to every row's Complete cell, but only when neither loading nor a
        /// caller has cleared m_bUpdateCompleteGridCheckBox. Changed cells are then repriced
        /// through CellValueChanged. The flag is set to true at the end whichever path was taken,
        /// restoring it for callers that cleared it.
        /// </summary>
        private void chkCompleteAll_CheckedChanged(object sender, EventArgs e)
        {
            if (!m_bLoading && m_bUpdateCompleteGridCheckBox)
            {
                bool isChecked = chkCompleteAll.Checked;

                foreach (DataGridViewRow dgvr in dgvTouchTimes.Rows)
                {
                    dgvr.Cells[colComplete.Index].Value= isChecked;
                }
            }
            m_bUpdateCompleteGridCheckBox = true;
        }

        /// <summary>
        /// True when no row has Complete set to false. Rows with a null Complete are skipped, so an
        /// empty grid, or one where every Complete cell is null, gives true. The first false value
        /// ends the search.
        /// </summary>
        private bool IsCompleteAllCheck()
        {
            bool isChecked = true;

            foreach (DataGridViewRow dgvr in dgvTouchTimes.Rows)
            {
                if(dgvr.Cells[colComplete.Index].Value!=null)
                {
                    isChecked = (bool)dgvr.Cells[colComplete.Index].Value;
                    if (isChecked==false)
                    {
                        isChecked = false;
                        break;
                    }
                }
            }
            return isChecked;
        }
        #endregion

        /// <summary>
        /// Disposes the designer container, which owns the ErrorProvider created in
        /// InitializeComponent.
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
        /// Builds the controls: the grid inside the group box, with the add/delete menu and the
        /// bottom panel holding total time, remaining time, total cost and the two checkboxes.
        /// Users cannot add or delete rows in the grid directly, only through the menu. Editing
        /// starts on entering a cell, and only one row can be selected. The computed Time, Cost,
        /// Total Time and Total Cost columns are read-only with a silver background, and layout and
        /// text come from the resource file.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TouchTimePricingControl));
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle4 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle5 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle6 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle7 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle8 = new DataGridViewCellStyle();
            this.gbxTouchTimes = new GroupBox();
            this.dgvTouchTimes = new DataGridView();
            this.menuStrip = new MenuStrip();
            this.mnuAdd = new ToolStripMenuItem();
            this.mnuDelete = new ToolStripMenuItem();
            this.pnlBottom = new Panel();
            this.panel1 = new Panel();
            this.txtRemainingTime = new TextBox();
            this.lblRemainingTime = new Label();
            this.chkCompleteAll = new CheckBox();
            this.pnlTotalTime = new Panel();
            this.txtTotalTime = new TextBox();
            this.lblTotalTime = new Label();
            this.pnlTotalCost = new Panel();
            this.txtTotalCost = new TextBox();
            this.ltlTotalCost = new Label();
            this.chkSkipPricing = new CheckBox();
            this.errorProvider = new ErrorProvider(this.components);
            this.dataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new DataGridViewTextBoxColumn();
            this.colProblem = new DataGridViewComboBoxColumn();
            this.colComponent = new DataGridViewComboBoxColumn();
            this.colService = new DataGridViewComboBoxColumn();
            this.colReasonCode = new DataGridViewComboBoxColumn();
            this.colType = new DataGridViewComboBoxColumn();
            this.colNoCharge = new DataGridViewCheckBoxColumn();
            this.colCrewSize = new DataGridViewComboBoxColumn();
            this.colSkillLevel = new DataGridViewComboBoxColumn();
            this.colQty = new DataGridViewTextBoxColumn();
            this.colMultByLineQty = new DataGridViewCheckBoxColumn();
            this.colTime = new DataGridViewTextBoxColumn();
            this.colComplete = new DataGridViewCheckBoxColumn();
            this.colCost = new DataGridViewTextBoxColumn();
            this.colTotalTime = new DataGridViewTextBoxColumn();
            this.colTotalCost = new DataGridViewTextBoxColumn();
            this.gbxTouchTimes.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvTouchTimes)).BeginInit();
            this.menuStrip.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.panel1.SuspendLayout();
            this.pnlTotalTime.SuspendLayout();
            this.pnlTotalCost.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // gbxTouchTimes
            // 
            this.gbxTouchTimes.Controls.Add(this.dgvTouchTimes);
            this.gbxTouchTimes.Controls.Add(this.menuStrip);
            this.gbxTouchTimes.Controls.Add(this.pnlBottom);
            resources.ApplyResources(this.gbxTouchTimes, "gbxTouchTimes");
            this.gbxTouchTimes.Name = "gbxTouchTimes";
            this.gbxTouchTimes.TabStop = false;
            // 
            // dgvTouchTimes
            // 
            this.dgvTouchTimes.AllowUserToAddRows = false;
            this.dgvTouchTimes.AllowUserToDeleteRows = false;
            this.dgvTouchTimes.AllowUserToOrderColumns = true;
            resources.ApplyResources(this.dgvTouchTimes, "dgvTouchTimes");
            this.dgvTouchTimes.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvTouchTimes.Columns.AddRange(new DataGridViewColumn[] {
            this.colProblem,
            this.colComponent,
            this.colService,
            this.colReasonCode,
            this.colType,
            this.colNoCharge,
            this.colCrewSize,
            this.colSkillLevel,
            this.colQty,
            this.colMultByLineQty,
            this.colTime,
            this.colComplete,
            this.colCost,
            this.colTotalTime,
            this.colTotalCost});
            this.dgvTouchTimes.EditMode = DataGridViewEditMode.EditOnEnter;
            this.dgvTouchTimes.MultiSelect = false;
            this.dgvTouchTimes.Name = "dgvTouchTimes";
            this.dgvTouchTimes.CellBeginEdit += new DataGridViewCellCancelEventHandler(this.dgvTouchTimes_CellBeginEdit);
            this.dgvTouchTimes.CellEndEdit += new DataGridViewCellEventHandler(this.dgvTouchTimes_CellEndEdit);
            this.dgvTouchTimes.CellEnter += new DataGridViewCellEventHandler(this.dgvTouchTimes_CellEnter);
            this.dgvTouchTimes.CellValueChanged += new DataGridViewCellEventHandler(this.dgvTouchTimes_CellValueChanged);
            this.dgvTouchTimes.CurrentCellDirtyStateChanged += new EventHandler(this.dgvTouchTimes_CurrentCellDirtyStateChanged);
            this.dgvTouchTimes.DataError += new DataGridViewDataErrorEventHandler(this.dgvTouchTimes_DataError);
            this.dgvTouchTimes.RowHeaderMouseClick += new DataGridViewCellMouseEventHandler(this.dgvTouchTimes_RowHeaderMouseClick);
            // 
            // menuStrip
            // 
            this.menuStrip.Items.AddRange(new ToolStripItem[] {
            this.mnuAdd,
            this.mnuDelete});
            resources.ApplyResources(this.menuStrip, "menuStrip");
            this.menuStrip.Name = "menuStrip";
            // 
            // mnuAdd
            // 
            resources.ApplyResources(this.mnuAdd, "mnuAdd");
            this.mnuAdd.Name = "mnuAdd";
            this.mnuAdd.Click += new EventHandler(this.mnuAdd_Click);
            // 
            // mnuDelete
            // 
            resources.ApplyResources(this.mnuDelete, "mnuDelete");
            this.mnuDelete.Name = "mnuDelete";
            this.mnuDelete.Click += new EventHandler(this.mnuDelete_Click);
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.panel1);
            this.pnlBottom.Controls.Add(this.chkCompleteAll);
            this.pnlBottom.Controls.Add(this.pnlTotalTime);
            this.pnlBottom.Controls.Add(this.pnlTotalCost);
            this.pnlBottom.Controls.Add(this.chkSkipPricing);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.txtRemainingTime);
            this.panel1.Controls.Add(this.lblRemainingTime);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // txtRemainingTime
            // 
            resources.ApplyResources(this.txtRemainingTime, "txtRemainingTime");
            this.txtRemainingTime.Name = "txtRemainingTime";
            this.txtRemainingTime.ReadOnly = true;
            // 
            // lblRemainingTime
            // 
            resources.ApplyResources(this.lblRemainingTime, "lblRemainingTime");
            this.lblRemainingTime.Name = "lblRemainingTime";
            // 
            // chkCompleteAll
            // 
            resources.ApplyResources(this.chkCompleteAll, "chkCompleteAll");
            this.chkCompleteAll.Name = "chkCompleteAll";
            this.chkCompleteAll.UseVisualStyleBackColor = true;
            this.chkCompleteAll.CheckedChanged += new EventHandler(this.chkCompleteAll_CheckedChanged);
            // 
            // pnlTotalTime
            // 
            this.pnlTotalTime.Controls.Add(this.txtTotalTime);
            this.pnlTotalTime.Controls.Add(this.lblTotalTime);
            resources.ApplyResources(this.pnlTotalTime, "pnlTotalTime");
            this.pnlTotalTime.Name = "pnlTotalTime";
            // 
            // txtTotalTime
            // 
            resources.ApplyResources(this.txtTotalTime, "txtTotalTime");
            this.txtTotalTime.Name = "txtTotalTime";
            this.txtTotalTime.ReadOnly = true;
            // 
            // lblTotalTime
            // 
            resources.ApplyResources(this.lblTotalTime, "lblTotalTime");
            this.lblTotalTime.Name = "lblTotalTime";
            // 
            // pnlTotalCost
            // 
            this.pnlTotalCost.Controls.Add(this.txtTotalCost);
            this.pnlTotalCost.Controls.Add(this.ltlTotalCost);
            resources.ApplyResources(this.pnlTotalCost, "pnlTotalCost");
            this.pnlTotalCost.Name = "pnlTotalCost";
            // 
            // txtTotalCost
            // 
            resources.ApplyResources(this.txtTotalCost, "txtTotalCost");
            this.txtTotalCost.Name = "txtTotalCost";
            this.txtTotalCost.ReadOnly = true;
            // 
            // ltlTotalCost
            // 
            resources.ApplyResources(this.ltlTotalCost, "ltlTotalCost");
            this.ltlTotalCost.Name = "ltlTotalCost";
            // 
            // chkSkipPricing
            // 
            resources.ApplyResources(this.chkSkipPricing, "chkSkipPricing");
            this.chkSkipPricing.Name = "chkSkipPricing";
            this.chkSkipPricing.UseVisualStyleBackColor = true;
            this.chkSkipPricing.CheckedChanged += new EventHandler(this.chkSkipPricing_CheckedChanged);
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // dataGridViewTextBoxColumn1
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            // 
            // dataGridViewTextBoxColumn2
            // 
            dataGridViewCellStyle1.Format = "N0";
            dataGridViewCellStyle1.NullValue = null;
            this.dataGridViewTextBoxColumn2.DefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            this.dataGridViewTextBoxColumn2.Resizable = DataGridViewTriState.True;
            this.dataGridViewTextBoxColumn2.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn3
            // 
            dataGridViewCellStyle2.Format = "C2";
            dataGridViewCellStyle2.NullValue = "0";
            this.dataGridViewTextBoxColumn3.DefaultCellStyle = dataGridViewCellStyle2;
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn4
            // 
            dataGridViewCellStyle3.BackColor = Color.Silver;
            this.dataGridViewTextBoxColumn4.DefaultCellStyle = dataGridViewCellStyle3;
            resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            this.dataGridViewTextBoxColumn4.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn5
            // 
            this.dataGridViewTextBoxColumn5.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            dataGridViewCellStyle4.BackColor = Color.Silver;
            dataGridViewCellStyle4.Format = "C2";
            this.dataGridViewTextBoxColumn5.DefaultCellStyle = dataGridViewCellStyle4;
            resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            this.dataGridViewTextBoxColumn5.ReadOnly = true;
            // 
            // colProblem
            // 
            this.colProblem.FlatStyle = FlatStyle.Flat;
            resources.ApplyResources(this.colProblem, "colProblem");
            this.colProblem.Name = "colProblem";
            // 
            // colComponent
            // 
            this.colComponent.FlatStyle = FlatStyle.Flat;
            resources.ApplyResources(this.colComponent, "colComponent");
            this.colComponent.Name = "colComponent";
            // 
            // colService
            // 
            this.colService.FlatStyle = FlatStyle.Flat;
            resources.ApplyResources(this.colService, "colService");
            this.colService.Name = "colService";
            // 
            // colReasonCode
            // 
            this.colReasonCode.FlatStyle = FlatStyle.Flat;
            resources.ApplyResources(this.colReasonCode, "colReasonCode");
            this.colReasonCode.Name = "colReasonCode";
            this.colReasonCode.SortMode = DataGridViewColumnSortMode.Automatic;
            // 
            // colType
            // 
            this.colType.FlatStyle = FlatStyle.Flat;
            resources.ApplyResources(this.colType, "colType");
            this.colType.Name = "colType";
            this.colType.Resizable = DataGridViewTriState.True;
            this.colType.SortMode = DataGridViewColumnSortMode.Automatic;
            // 
            // colNoCharge
            // 
            resources.ApplyResources(this.colNoCharge, "colNoCharge");
            this.colNoCharge.Name = "colNoCharge";
            // 
            // colCrewSize
            // 
            this.colCrewSize.FlatStyle = FlatStyle.Flat;
            resources.ApplyResources(this.colCrewSize, "colCrewSize");
            this.colCrewSize.Name = "colCrewSize";
            // 
            // colSkillLevel
            // 
            this.colSkillLevel.FlatStyle = FlatStyle.Flat;
            resources.ApplyResources(this.colSkillLevel, "colSkillLevel");
            this.colSkillLevel.Name = "colSkillLevel";
            // 
            // colQty
            // 
            resources.ApplyResources(this.colQty, "colQty");
            this.colQty.Name = "colQty";
            // 
            // colMultByLineQty
            // 
            resources.ApplyResources(this.colMultByLineQty, "colMultByLineQty");
            this.colMultByLineQty.Name = "colMultByLineQty";
            // 
            // colTime
            // 
            dataGridViewCellStyle5.BackColor = Color.Silver;
            dataGridViewCellStyle5.Format = "N0";
            dataGridViewCellStyle5.NullValue = null;
            this.colTime.DefaultCellStyle = dataGridViewCellStyle5;
            resources.ApplyResources(this.colTime, "colTime");
            this.colTime.Name = "colTime";
            this.colTime.ReadOnly = true;
            this.colTime.Resizable = DataGridViewTriState.True;
            this.colTime.SortMode = DataGridViewColumnSortMode.NotSortable;
            // 
            // colComplete
            // 
            resources.ApplyResources(this.colComplete, "colComplete");
            this.colComplete.Name = "colComplete";
            // 
            // colCost
            // 
            dataGridViewCellStyle6.BackColor = Color.Silver;
            dataGridViewCellStyle6.Format = "C2";
            dataGridViewCellStyle6.NullValue = "0";
            this.colCost.DefaultCellStyle = dataGridViewCellStyle6;
            resources.ApplyResources(this.colCost, "colCost");
            this.colCost.Name = "colCost";
            this.colCost.ReadOnly = true;
            // 
            // colTotalTime
            // 
            dataGridViewCellStyle7.BackColor = Color.Silver;
            this.colTotalTime.DefaultCellStyle = dataGridViewCellStyle7;
            resources.ApplyResources(this.colTotalTime, "colTotalTime");
            this.colTotalTime.Name = "colTotalTime";
            this.colTotalTime.ReadOnly = true;
            // 
            // colTotalCost
            // 
            this.colTotalCost.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            dataGridViewCellStyle8.BackColor = Color.Silver;
            dataGridViewCellStyle8.Format = "C2";
            this.colTotalCost.DefaultCellStyle = dataGridViewCellStyle8;
            resources.ApplyResources(this.colTotalCost, "colTotalCost");
            this.colTotalCost.Name = "colTotalCost";
            this.colTotalCost.ReadOnly = true;
            // 
            // TouchTimePricingControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.gbxTouchTimes);
            this.Name = "TouchTimePricingControl";
            this.gbxTouchTimes.ResumeLayout(false);
            this.gbxTouchTimes.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvTouchTimes)).EndInit();
            this.menuStrip.ResumeLayout(false);
            this.menuStrip.PerformLayout();
            this.pnlBottom.ResumeLayout(false);
            this.pnlBottom.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.pnlTotalTime.ResumeLayout(false);
            this.pnlTotalTime.PerformLayout();
            this.pnlTotalCost.ResumeLayout(false);
            this.pnlTotalCost.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
