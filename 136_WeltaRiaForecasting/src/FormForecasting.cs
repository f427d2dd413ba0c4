/*
 * Shows a dialog that lists quotes with one checkbox each for the quote's forecast flag. The
 * constructor stores its inputs, builds the designer controls, attaches help, and fills the grid
 * through LoadForecastingForm. That method adds one row per quote in list order, tags each row
 * with its index, and locks rows for quotes that are booked, open elsewhere or read-only. On
 * accept, pending grid edits are committed. UpdateQuoteObjects then writes the checkbox values
 * back onto the caller's quote objects and stamps changed quotes with TempFlag and a change time.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ForecastingResources;

namespace WeltaRia.Forecasting
{
    public partial class FormForecasting : Form
    {
        #region Constants and Private Members
        /// <summary>
        /// Created in the constructor after InitializeComponent, and ties the form's help to a
        /// single topic.
        /// </summary>
        HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Home_Screen/Project_Tree.htm";
        private clsApplicationObject m_oAppObject = null;
        /// <summary>
        /// When true, the first row (index 0) starts read-only; the other rows start editable.
        /// </summary>
        private bool m_bEnableChildEditOnly = false;
        /// <summary>
        /// Retail contracting mode presets the checkboxes so only the first row is checked. It also
        /// skips the save warning for the current quote and enables the message about locked
        /// changes.
        /// </summary>
        private bool m_bForContractingRetail = false;
        private List<clsQuotation> m_oQuoteList = null;
        /// <summary>
        /// LoadForecastingForm calls Contains on this list, so the constructor must set it to a
        /// non-null list before loading.
        /// </summary>
        private List<Guid> m_oOpenQuoteIDList = null;
        /// <summary>
        /// May be null; null means no row is treated as the current quote.
        /// </summary>
        private clsQuotation m_oCurrentQuote = null;

        /// <summary>
        /// These indices match the order in which InitializeComponent adds the columns to the grid.
        /// </summary>
        private const int CHECK_COLUMN = 0;
        private const int QUOTE_NUMBER_COLUMN = 1;
        private const int QUOTE_NAME_COLUMN = 2;
        #endregion

        #region Constructors
        /// <summary>
        /// Same as the full constructor with retail contracting mode off.
        /// </summary>
        public FormForecasting(System.Drawing.Icon icon, clsApplicationObject appObject, List<clsQuotation> quoteList
            , bool enableChildEditOnly, List<Guid> openQuoteIDs, clsQuotation currentQuote)
            : this(icon, appObject, quoteList, enableChildEditOnly, openQuoteIDs, false, currentQuote)
        {
        }

        public FormForecasting(System.Drawing.Icon oIcon, clsApplicationObject oAppObject, List<clsQuotation> oQuoteList
            , bool EnableChildEditOnly, List<Guid> openQuoteIDs, bool forContractRetail, clsQuotation currentQuote)
        {
            // These fields are assigned before LoadForecastingForm runs, because loading reads
            // every one of them.
            this.m_oAppObject = oAppObject;
            this.Icon = oIcon;
            this.m_oQuoteList = oQuoteList;
            this.m_bEnableChildEditOnly = EnableChildEditOnly;
            this.OpenQuoteIDList = openQuoteIDs;
            this.m_bForContractingRetail = forContractRetail;
            this.m_oCurrentQuote = currentQuote;

            InitializeComponent();

       
            hpHelpProvider = new HelpProvider();

            // The title-bar help button appears only because the designer hides the minimize and
            // maximize boxes.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            this.LoadForecastingForm();
        }

        /// <summary>
        /// The row whose Tag holds i is read back into m_oQuoteList[i], so this relies on
        /// LoadForecastingForm adding one row per quote, with no rows added or
        /// deleted since.
        /// </summary>
        private bool UpdateQuoteObjects()
        {
            for (int i = 0; i < this.grdForecast.Rows.Count; i++)
            {
                // The old value is kept so a change can be detected, and restored if the user
                // declines.
                bool oldFlag = this.m_oQuoteList[i].Forecast;

                DataGridViewRow oRow = this.GetRowForQuote(i);
                if (oRow != null && oRow.Cells[CHECK_COLUMN] != null)
                {
                    // Convert.ToBoolean turns a null cell value into false.
                    this.m_oQuoteList[i].Forecast = Convert.ToBoolean(oRow.Cells[CHECK_COLUMN].Value);
                }
                else
                {
                    this.m_oQuoteList[i].Forecast = false;
                }

                // For the current quote outside retail mode, a toggled flag needs confirmation.
                // Answering No restores the flag and skips the TempFlag update, so TempFlag keeps
                // its earlier value.
                if (this.m_oCurrentQuote != null && this.m_oQuoteList[i].QuotationID == this.m_oCurrentQuote.QuotationID)
                {
                    if (this.m_oQuoteList[i].Forecast != oldFlag && !this.m_bForContractingRetail)
                    {
                        if (ZALDETIABox.Show(string.Format(Strings.ForecastSaveWarning, this.m_oCurrentQuote.QuoteNumber), Strings.Forecasting, System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.No)
                        {
                            this.m_oQuoteList[i].Forecast = oldFlag;
                            continue;
                        }
                    }
                }

                // For example, false changed to true sets TempFlag and stamps
                // LastQuoteHeaderChange with the current time. An unchanged flag clears TempFlag.
                if (this.m_oQuoteList[i].Forecast != oldFlag)
                    this.m_oQuoteList[i].TempFlag = true;
                else
                    this.m_oQuoteList[i].TempFlag = false;

                if (this.m_oQuoteList[i].TempFlag)
                    this.m_oQuoteList[i].LastQuoteHeaderChange = DateTime.Now;
            }

            return true;
        }

        /// <summary>
        /// Scans the rows linearly for the one whose Tag equals the index. It returns null when
        /// none matches, and the caller then treats that quote's flag as false.
        /// </summary>
        private DataGridViewRow GetRowForQuote(int index)
        {
            foreach (DataGridViewRow row in this.grdForecast.Rows)
            {
                if (row.Tag is int && (int)row.Tag == index)
                    return row;
            }
            return null;
        }

        #endregion


        /// <summary>
        /// Scales the grid's sizes along with the form during font-based automatic scaling.
        /// </summary>
        protected override void ScaleControl(System.Drawing.SizeF factor, System.Windows.Forms.BoundsSpecified specified)
        {
            base.ScaleControl(factor, specified);

            UIHelper.ScaleDataGridView(this.grdForecast, factor);
        }

        private void LoadForecastingForm()
        {
            // The configured application icon replaces the icon passed to the constructor.
            if (m_oAppObject.AppConfig.ApplicationIconActual != null)
            {
                Icon = m_oAppObject.AppConfig.ApplicationIconActual;
            }

            // Set when any quote is locked because it is open elsewhere; after the loop it
            // triggers the retail-mode message.
            bool forecastChangesLocked = false;
            foreach (clsQuotation oQuotationTemp in m_oQuoteList)
            {
                int iRow;

                //check for readonly
                bool wasBooked = oQuotationTemp.BookDate > DateTime.MinValue || oQuotationTemp.WasBooked || oQuotationTemp.Status == QuoteStatus.OpenSaved;
                iRow = grdForecast.Rows.Add();
                // The grid allows no user-added rows and starts empty, so the row index equals the
                // quote's position in m_oQuoteList.
                grdForecast.Rows[iRow].Tag = iRow;

                // The checks below only ever set ReadOnly to true, so they can lock a row but
                // never unlock the first row.
                grdForecast.Rows[iRow].ReadOnly = ((iRow == 0) ? m_bEnableChildEditOnly : false);

                if (wasBooked)
                {
                    grdForecast.Rows[iRow].Cells[CHECK_COLUMN].ToolTipText = "This quote has been booked; its forecast status can not be changed.";
                    grdForecast.Rows[iRow].ReadOnly = true;
                }
                else
                {
                    // A quote open elsewhere is locked, but the current quote stays editable even
                    // when it appears in the open list.
                    if (m_oOpenQuoteIDList.Contains(oQuotationTemp.QuotationID)
                        && (this.m_oCurrentQuote == null || this.m_oCurrentQuote.QuotationID != oQuotationTemp.QuotationID))
                    {
                        forecastChangesLocked = true;
                        grdForecast.Rows[iRow].ReadOnly = true;
                        grdForecast.Rows[iRow].Cells[CHECK_COLUMN].ToolTipText = "This quote is currently open.  It must be closed to change its forecast status.";
                    }
                    else if (oQuotationTemp.ReadOnly)
                    {
                        grdForecast.Rows[iRow].ReadOnly = true;
                        grdForecast.Rows[iRow].Cells[CHECK_COLUMN].ToolTipText = "This quote is read only; its forecast status can not be changed.";
                    }
                }

                // Locked rows show the stored flag with grey backgrounds.
                if (grdForecast.Rows[iRow].ReadOnly)
                {
                    grdForecast.Rows[iRow].Cells[CHECK_COLUMN].Value = oQuotationTemp.Forecast;
                    grdForecast.Rows[iRow].Cells[CHECK_COLUMN].Style.BackColor = System.Drawing.Color.DarkGray;
                    grdForecast.Rows[iRow].Cells[QUOTE_NUMBER_COLUMN].Style.BackColor = System.Drawing.Color.LightGray;
                    grdForecast.Rows[iRow].Cells[QUOTE_NAME_COLUMN].Style.BackColor = System.Drawing.Color.LightGray;
                }
                else if (!m_bForContractingRetail)
                {
                    grdForecast.Rows[iRow].Cells[CHECK_COLUMN].Value = oQuotationTemp.Forecast;
                }
                else     //For Retail Contracting, the only checked quote is this one
                {
                    // For example, with three editable rows only row 0 is checked, whatever each
                    // stored Forecast value is.
                    grdForecast.Rows[iRow].Cells[CHECK_COLUMN].Value = (iRow == 0);
                }


                // UserQuoteNumber must be non-null here because its Length is read.
                if (oQuotationTemp.UserQuoteNumber.Length > 0)
                    grdForecast.Rows[iRow].Cells[QUOTE_NUMBER_COLUMN].Value = oQuotationTemp.UserQuoteNumber;
                else
                    grdForecast.Rows[iRow].Cells[QUOTE_NUMBER_COLUMN].Value = "<unassigned>";

                grdForecast.Rows[iRow].Cells[QUOTE_NAME_COLUMN].Value = oQuotationTemp.QuotationName;
            }

            if (m_bForContractingRetail && forecastChangesLocked)
            {
                // Shown once after all rows are loaded, only in retail mode when some quote was
                // locked as open elsewhere.
                MessageBox.Show(Strings.AllTheForecastFlagChangesCannotBeSavedBecauseOtherQuotesFromThisProjectAreCurrentlyOpen + Strings.PleaseCloseTheOtherQuoteSFromThisProjectAndContractThisQuoteAgain,
                    Strings.Forecasting);
            }
            // The note appears only when two or more quotes are listed.
            lblNote.Visible = grdForecast.RowCount > 1;
        }

        public List<Guid> OpenQuoteIDList
        {
            get { return m_oOpenQuoteIDList; }
            set { m_oOpenQuoteIDList = value; }
        }

























        #region User Events






        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            // EndEdit commits a pending checkbox edit. Clearing CurrentCell and setting it back
            // forces the value into the cell before it is read. If the commit throws, only the
            // original cell and its selection are restored.
            DataGridViewCell oCurrentCell = grdForecast.CurrentCell;
            try
            {
                grdForecast.EndEdit();
                grdForecast.CurrentCell = null;
                grdForecast.CurrentCell = oCurrentCell;
            }
            catch
            {
                grdForecast.CurrentCell = oCurrentCell;
                grdForecast.CurrentCell.Selected = true;
            }

            if (UpdateQuoteObjects() == false)
            {
                if (ZALDETIABox.Show(Strings.ThereWereErrorsUpdatingQuotesWouldYouLikeToContinue, Strings.Forecasting, System.Windows.Forms.MessageBoxButtons.YesNo, Icon) == DialogResult.Yes)
                {
                    this.DialogResult = DialogResult.Cancel;
                    this.Close();
                }
            }
            else
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }

        /// <summary>
        /// Handling this event, even with an empty body, stops the grid from showing its default
        /// data-error dialog.
        /// </summary>
        private void grdForecast_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
        }

        private void grdForecast_NewRowNeeded(object sender, DataGridViewRowEventArgs e)
        {
        }

        private void grdForecast_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // Header clicks report index -1 and are ignored.
            if (e.RowIndex < 0 || e.ColumnIndex < 0)
                return;

            var cell = this.grdForecast.Rows[e.RowIndex].Cells[e.ColumnIndex];
            // Clicking a locked checkbox shows the reason stored in the cell's tooltip during
            // loading, or a resource message when no tooltip was set.
            if (e.ColumnIndex == CHECK_COLUMN && cell.ReadOnly)
            {
                string msg = cell.ToolTipText;
                if (String.IsNullOrEmpty(msg))
                {
                    msg = ForecastingResources.Strings.ThisQuoteIsReadOnlyItsForecastStatusCanNotBeChanged;
                }
                MessageBox.Show(msg, ForecastingResources.Strings.Forecasting, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

    }

    #endregion
}
