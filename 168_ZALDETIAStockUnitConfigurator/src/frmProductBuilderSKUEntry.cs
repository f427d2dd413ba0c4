using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.CallOldParadigm;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.ApplicationObject;
using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.StockUnitDataAccess;

namespace ZALDETIA.StockUnitConfigurator
{
    public partial class frmProductBuilderSKUEntry : Form
    {
        #region Private Enums

        /// <summary>
        /// Result of one search attempt. Only CanceledByUser makes RowValidating cancel validation.
        /// </summary>
        private enum SearchForStockUnitResult
        {
            None,
            Success,
            Error,
            CanceledByUser,
            NoResultsFound
        }

        #endregion Private Enums

        #region Private Member Variables

        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/SKU_Configurator/The_Stock_Unit_Configurator1.htm";

        private ZALDETIA.LocalDataAccess.clsDataAccess m_oLDA = null;
        private clsQuotation m_oQuote = null;
        /// <summary>
        /// The last valid quantity, captured when a quantity edit begins and restored when the new
        /// value is rejected.
        /// </summary>
        private int m_iPrevQty = 1;
        private clsApplicationObject m_oAppObject = null;
        private ClientInfo m_oClientInfo = null;
        private AProgrammingPoints m_oProgrammingPoints = null;
        private string m_sPreviousSearchValue = null;
        /// <summary>
        /// The back colour used for every cell of a row that has an error.
        /// </summary>
        private Color c_ErrorColor = Color.MistyRose;

        #endregion Private Member Variables

        #region Constructor(s)

        public frmProductBuilderSKUEntry(clsQuotation Quote, clsApplicationObject AppObject, AProgrammingPoints ProgrammingPoints)
        {
            InitializeComponent();

            // Set up 'Help' button -----------------------------------
            this.hpHelpProvider = new HelpProvider();

            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            // ---------------------------------------------------------
            btnFullText.Checked = StockUnitConfigurator.Properties.Settings.Default.FullTextSearch;
            if (AppObject.AppConfig.AllowSKUFileLookup)
            {
                clmActualPrice.Visible = true;
                clmListPrice.Visible = true;
                clmAvailable.Visible = true;
                clmSKUNumber.Width = 175;
                clmQuantity.Width = 60;
                clmActualPrice.Width = 80;
                clmListPrice.Width = 80;
                clmAvailable.Width = 60;
            }
            else
            {
                clmActualPrice.Visible = false;
                clmListPrice.Visible = false;
                clmAvailable.Visible = false;
                clmSKUNumber.Width = 250;
                clmQuantity.Width = 60;
            }
            if (AppObject.AppConfig.ShowOnlySKUPrice)
            {
                // When list price is hidden its width goes to actual price. With SKU lookup on,
                // that gives 80 + 80 = 160.
                clmActualPrice.Width = clmActualPrice.Width + clmListPrice.Width;
                clmListPrice.Visible = false;
            }
            if (!string.IsNullOrEmpty(AppObject.AppConfig.SKUPriceColumnName))
            {
                clmActualPrice.HeaderText = AppObject.AppConfig.SKUPriceColumnName;
            }

            // The designer header text and window title act as format strings; the configured name
            // fills their placeholder.
            clmSKUNumber.HeaderText = string.Format(clmSKUNumber.HeaderText, AppObject.AppConfig.SystemNameSKU.ToTitleCase());
            this.Text = string.Format(this.Text, AppObject.AppConfig.SystemNameStockUnit.ToTitleCase());
            // The configured search message replaces the designer placeholder "Type to search (*
            // for wildcard)".
            clmSKUNumber.DefaultCellStyle.NullValue = AppObject.AppConfig.StockUnitSearchMessage;
            clmDescription.DefaultCellStyle.NullValue = AppObject.AppConfig.StockUnitSearchMessage;
            clmDescription.HeaderText = ZALDETIA.StockUnitConfigurator.Resources.Strings.Description;

            m_oLDA = AppObject.LocalDataAccess;
            m_oQuote = Quote;
            m_oAppObject = AppObject;
            m_oProgrammingPoints = ProgrammingPoints;
            // Client information is loaded once, when the dialog is built.
            m_oClientInfo = m_oAppObject.DataAccess.GetConfiguratorClientInfo(Quote.ClientID);
        }



        #endregion Constructor(s)

        #region Public Properties

        /// <summary>
        /// Get the configure line items added from this dialog.  This is valid
        /// if the return value from the ShowDialog method is DialogResult.Ok
        /// </summary>
        public LineItemMasterList CreatedLines { get; private set; }

        #endregion Public Properties

        #region Private Methods

        /// <summary>
        /// Attempts to locate a quote token, starting with the quote that is currently
        /// being worked on, and then going through all of the grid's rows until one
        /// has been found or until they have all been checked.
        /// </summary>
        /// <returns>Quote token, if any exist, otherwise string.Empty</returns>
        private string GetQuoteToken()
        {
            string sReturn = m_oQuote.Token;

            // Attempt to get a token if one didn't already exist.
            if (string.IsNullOrEmpty(sReturn))
            {
                foreach (DataGridViewRow row in this.dgvStockUnits.Rows)
                {
                    if (row.Tag != null && row.Tag is StockUnit)
                    {
                        StockUnit stockUnit = row.Tag as StockUnit;
                        if (!string.IsNullOrEmpty(stockUnit.Token))
                        {
                            sReturn = stockUnit.Token;
                            break;
                        }
                    }
                }
            }

            return sReturn;
        }

        /// <summary>
        /// Determines whether or not there are any errors in the grid.
        /// </summary>
        /// <returns>True, if errors exist; otherwise, false.</returns>
        private bool ErrorsExist()
        {
            // A row counts as an error only through a non-empty ErrorText; this is the single gate
            // for enabling Accept.
            bool bReturn = false;

            foreach (DataGridViewRow row in this.dgvStockUnits.Rows)
            {
                if (!string.IsNullOrEmpty(row.ErrorText))
                {
                    bReturn = true;
                    break;
                }
            }

            return bReturn;
        }

        private void SetError(DataGridViewRow row, string errorMessage)
        {
            // The Error status fills the search cell with the generic error text.
            SetError(row, errorMessage, SearchForStockUnitResult.Error);
        }

        private void SetError(DataGridViewRow row, string errorMessage, SearchForStockUnitResult status)
        {
            // Replace the current search cell with an entirely new cell...this
            // works around any issues with conflicts between editing and data
            // cell types...and error icon issues.
            row.Cells[clmSearch.Index] = new DataGridViewTextBoxCell();
            // None and Success leave the status cell empty. Any value not listed falls to the
            // unknown-error text.
            string sStatusText = string.Empty;
            switch (status)
            {
                case SearchForStockUnitResult.Error:
                    sStatusText = ZALDETIA.StockUnitConfigurator.Resources.Strings.Error;
                    break;

                case SearchForStockUnitResult.NoResultsFound:
                    // Replace removes every period in the resource text, not only a trailing one.
                    sStatusText = ZALDETIA.StockUnitConfigurator.Resources.Strings.NoResultsFound.Replace(".", "");
                    break;

                case SearchForStockUnitResult.CanceledByUser:
                    sStatusText = ZALDETIA.StockUnitConfigurator.Resources.Strings.UserCanceled;
                    break;

                case SearchForStockUnitResult.None:
                    // Swallow
                    break;

                case SearchForStockUnitResult.Success:
                    // Swallow
                    break;

                default:
                    sStatusText = ZALDETIA.StockUnitConfigurator.Resources.Strings.UnknownError;
                    break;
            }
            row.Cells[clmSearch.Index].Value = sStatusText;

            row.ErrorText = errorMessage;
            DataGridViewCellStyle cellStyle;
            foreach (DataGridViewCell cell in row.Cells)
            {
                // GetDefaultCellStyle hands back the shared column or grid default style, so it is
                // cloned before tinting; setting BackColor on the shared object would tint every
                // cell that uses it.
                cellStyle = GetDefaultCellStyle(cell.ColumnIndex).Clone();
                cellStyle.BackColor = c_ErrorColor;
                cell.Style = cellStyle;
            }
            // Any error disables Accept. Only ClearError, row removal and row deletion recompute
            // it from ErrorsExist.
            btnAccept.Enabled = false;
        }

        /// <summary>
        /// Clears all errors from a particular row.
        /// </summary>
        /// <param name="row"></param>
        private void ClearError(DataGridViewRow row)
        {
            row.ErrorText = string.Empty;
            // Replace the current search cell with an entirely new cell...this
            // works around any issues with conflicts between editing and data
            // cell types...and error icon issues.
            row.Cells[clmSearch.Index] = new DataGridViewTextBoxCell();
            // After a row is resolved, the search cell stays read-only text.
            row.Cells[clmSearch.Index].ReadOnly = true;
            foreach (DataGridViewCell cell in row.Cells)
            {
                // The shared default style is assigned here without a clone, so later code must
                // clone before changing a cell's style, as the edit handlers do.
                cell.Style = GetDefaultCellStyle(cell.ColumnIndex);
            }

            // Determine if any other rows in the grid still have errors...nothing
            // can be accepted if any errors exist.
            btnAccept.Enabled = !ErrorsExist();
        }

        /// <summary>
        /// Gets the default style for a particular column.
        /// </summary>
        /// <param name="columnIndex"></param>
        /// <returns></returns>
        private DataGridViewCellStyle GetDefaultCellStyle(int columnIndex)
        {
            {
                // The Available column keeps its own default style. Every other cell, including
                // SKU number and description, gets the grid default, so those cells lose their
                // italic grey placeholder look after an error is cleared.
                if (columnIndex == clmAvailable.Index)
                {
                    return clmAvailable.DefaultCellStyle;
                }
                else
                {
                    return dgvStockUnits.DefaultCellStyle;
                }
            }
        }

        /// <summary>
        /// Determines if searches can be entered within a particular column.
        /// </summary>
        /// <param name="columnIndex"></param>
        /// <returns></returns>
        private bool IsColumnSearchable(int columnIndex)
        {
            return (columnIndex == clmSKUNumber.Index ||
                columnIndex == clmDescription.Index);
        }


        /// <summary>
        /// Attempts to locate a stock unit, given the search values entered in the row,
        /// the quote, and client.
        /// </summary>
        /// <param name="row">Row from the list of stock units</param>
        /// <returns>The result of the search.</returns>
        private SearchForStockUnitResult SearchForStockUnit(DataGridViewRow row)
        {
            SearchForStockUnitResult status = SearchForStockUnitResult.None;
            string message = string.Empty;

            // Rows already resolved return None without searching again.
            if (row.Tag == null)
            {

                string sSKUNumber = Convert.ToString(row.Cells[clmSKUNumber.Index].Value);
                string sDescription = Convert.ToString(row.Cells[clmDescription.Index].Value);

                if (!string.IsNullOrEmpty(sSKUNumber) || !string.IsNullOrEmpty(sDescription))
                {
                    // A trailing wildcard is always added to the number, so "AB12" is searched as
                    // "AB12*".
                    if (!string.IsNullOrEmpty(sSKUNumber) && !sSKUNumber.EndsWith("*"))
                    {
                        sSKUNumber += "*";
                    }
                    // The description gets a wildcard only when full-text search is off; in
                    // full-text mode it is passed as typed.
                    if (!btnFullText.Checked && !string.IsNullOrEmpty(sDescription) && !sDescription.EndsWith("*"))
                    {
                        sDescription += "*";
                    }

                    // This runs after the search terms were copied, so they are unaffected. The
                    // cells then show blank instead of the placeholder NullValue.
                    if (row.Cells[clmDescription.Index].Value == null)
                    {
                        row.Cells[clmDescription.Index].Value = string.Empty;
                    }
                    if (row.Cells[clmSKUNumber.Index].Value == null)
                    {
                        row.Cells[clmSKUNumber.Index].Value = string.Empty;
                    }

                    StockUnitDescriptionSearchOptions surd = new StockUnitDescriptionSearchOptions();
                    surd.FullTextSearch = btnFullText.Checked;
                    surd.SKUNumber = sSKUNumber;
                    surd.LineDescription = sDescription;


                    // ErrorMessage, SelectedStockUnitDescription and surd.TotalPages are all read
                    // before ShowDialog, so the search has already run once the constructor
                    // returns. When a selection is already set, the row is filled without showing
                    // the picker.
                    using (frmProductBuilderSelectMatchingSKU selectMatchingSKU =
                        new frmProductBuilderSelectMatchingSKU(m_oAppObject, m_oQuote, surd, m_oProgrammingPoints))
                    {
                        selectMatchingSKU.Icon = this.Icon;
                        if (!string.IsNullOrEmpty(selectMatchingSKU.ErrorMessage))
                        {
                            SetError(row, selectMatchingSKU.ErrorMessage);
                        }
                        else
                        {
                            if (selectMatchingSKU.SelectedStockUnitDescription != null)
                            {
                                status = AddStockUnit(selectMatchingSKU.SelectedStockUnitDescription, row);
                            }
                            else
                            {
                                // Zero pages means no matches at all, so the row is flagged with
                                // the NoResultsFound status text instead of the generic error
                                // text.
                                if (surd.TotalPages == 0)
                                {
                                    status = SearchForStockUnitResult.NoResultsFound;
                                    SetError(row,
                                        String.Format(ZALDETIA.StockUnitConfigurator.Resources.Strings.NoStockUnitInformationFound, 
                                        m_oAppObject.AppConfig.SystemNameStockUnit), status);
                                }
                                else
                                {
                                    DialogResult dr = selectMatchingSKU.ShowDialog();

                                    // Cancel leaves the row unflagged. RowValidating then cancels
                                    // validation so focus stays on the row.
                                    if (dr == DialogResult.Cancel)
                                    {
                                        status = SearchForStockUnitResult.CanceledByUser;
                                    }
                                    else if (dr == DialogResult.OK && selectMatchingSKU.SelectedStockUnitDescription != null)
                                    {
                                        status = AddStockUnit(selectMatchingSKU.SelectedStockUnitDescription, row);
                                    }
                                    else //This indicates if a generic error occured in the SelectMatchingSKU dialog box
                                    {
                                        status = SearchForStockUnitResult.Error;

                                        if (!string.IsNullOrEmpty(selectMatchingSKU.ErrorMessage))
                                        {
                                            SetError(row, selectMatchingSKU.ErrorMessage);
                                        }
                                        else
                                        {
                                            SetError(row, 
                                                String.Format(ZALDETIA.StockUnitConfigurator.Resources.Strings.NoStockUnitInformationFound, 
                                                m_oAppObject.AppConfig.SystemNameStockUnit));
                                        }
                                    }
                                }
                            }
                        }                    
                    }
                }
                else
                {
                    status = SearchForStockUnitResult.Error;
                    // Don't raise an error message if this row was the new line.
                    if (row.Index < (this.dgvStockUnits.Rows.Count - 1))
                    {
                        SetError(row, ZALDETIA.StockUnitConfigurator.Resources.Strings.NumberOrDescriptionMustBeEntered);
                    }
                }
            }

            return status;
        }

        /// <summary>
        /// Given a line item master and a row, this method attempts to configure
        /// certain cells within the row with data from the line item master, along
        /// with setting the tag of the row to the line item master.
        /// </summary>
        /// <param name="lim"></param>
        /// <param name="row"></param>
        /// <returns></returns>
        private SearchForStockUnitResult AddStockUnit(clsLineItemMaster lim, DataGridViewRow row)
        {
            SearchForStockUnitResult status = SearchForStockUnitResult.None;

            if (lim != null)
            {
                row.Cells[clmSKUNumber.Index].Value = lim.SKUIdentifier;
                row.Cells[clmSKUNumber.Index].ReadOnly = true;
                // A quantity is set only when none was typed. It is stored as a string, like user
                // input.
                if (string.IsNullOrEmpty(Convert.ToString(row.Cells[clmQuantity.Index].Value)))
                {
                    row.Cells[clmQuantity.Index].Value = "1";
                }
                string description = lim.Description;
                // "\r\n" is replaced first so a CRLF pair becomes one space, not two. For example,
                // "Bolt\r\nM8" becomes "Bolt M8".
                description = description.Replace("\r\n", " ").Replace("\r", " ").Replace("\n", " ");
                row.Cells[clmDescription.Index].Value = description;
                row.Cells[clmDescription.Index].ReadOnly = true;

                // A non-null Tag marks the row as resolved. SearchForStockUnit skips tagged rows,
                // and Accept processes only rows tagged with a clsLineItemMaster.
                row.Tag = lim;

                ClearError(row);
                status = SearchForStockUnitResult.Success;
            }
            else
            {
                status = SearchForStockUnitResult.Error;
                SetError(row, String.Format(ZALDETIA.StockUnitConfigurator.Resources.Strings.FullInformationCouldNotBeLoaded,
                    lim.SKUIdentifier));
            }

            return status;
        }

        #endregion Private Methods

        #region Event Handlers

        private void btnAccept_Click(object sender, EventArgs e)
        {
            Cursor cur = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                int newLineNumber = m_oQuote.NextLineItemMasterNumber;
                // CreatedLines is rebuilt on every click, so an earlier attempt that failed leaves
                // nothing behind.
                CreatedLines = new LineItemMasterList();
                string errorMessage = string.Empty;
                string warningMessge = string.Empty;
                string cmdLine = null;
                foreach (DataGridViewRow row in this.dgvStockUnits.Rows)
                {
                    if (row.Tag != null && row.Tag is clsLineItemMaster)
                    {
                        clsLineItemMaster lim = row.Tag as clsLineItemMaster;
                        lim.SKUIdentifier = string.Empty;

                        ConfiguratorStruct configuratorStructUsed = null;
                        // Only the first line item's type picks the configurator: WindowAndDoor uses
                        // the window and door configurator, every other type uses PDCore. LineItems must
                        // hold at least one entry.
                        if (((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.WindowAndDoor)
                        {
                             configuratorStructUsed = m_oLDA.GetNewestVersion(m_oLDA.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor));
                        }
                        else
                        {
                             configuratorStructUsed = m_oLDA.GetNewestVersion(m_oLDA.GetConfiguratorID(ConfiguratorTypes.PDCore));
                        }

                        // Without an application config, the configurator is never called on
                        // quantity changes for these lines.
                        if (m_oAppObject != null && m_oAppObject.AppConfig != null)
                        {
                            lim.CallConfiguratorOnQtyChange = m_oAppObject.AppConfig.CallConfiguratorOnQtyChange;
                        }
                        else
                        {
                            lim.CallConfiguratorOnQtyChange = false;
                        }
                        
                        CallConfigurator callConfiguratorA = new CallConfigurator(configuratorStructUsed, m_oAppObject, m_oProgrammingPoints, m_oQuote, null);
               
                        callConfiguratorA.ParentWindowHandle = this.Handle;

                        ConfiguratorStructList cfgList = m_oLDA.GetAllConfigurators();
                        Hashtable ht = new Hashtable();
                        foreach (ConfiguratorStruct cfg in cfgList)
                        {
                            // Hashtable.Add throws on a duplicate ConfiguratorID. That lands in
                            // the catch below, which nulls CreatedLines and keeps the dialog open.
                            ht.Add(cfg.ConfiguratorID, cfg);
                        }

                        CallConfigurator cc = new CallConfigurator(configuratorStructUsed, m_oAppObject, m_oProgrammingPoints, m_oQuote, ht);
                        cc.ParentWindowHandle = this.Handle;
                        // The key is moved to the newest version before any quantity change is
                        // applied.
                        cc.UseLatestPK = true; //Value passed through command string will not happen

                        bool success = cc.UpdatePKToLatest(ref lim, ref cmdLine, false, false, false, false, -1);
                        // Cell 1 is the quantity column only because of the designer's column
                        // order (SKU number, then quantity). Reordering the columns changes what
                        // is read here.
                        float quantity = Convert.ToSingle(row.Cells[1].Value);
                        // The quantity change runs only after a successful key update and only for
                        // quantities above 1; a quantity of 1 leaves the configured line as it is.
                        if (success && quantity > 1)
                        {
                            success = cc.ApplyQuantityChange(ref lim, quantity, ref cmdLine);
                        }
                        // A failed row is flagged, which disables Accept, and its message is
                        // collected. Lines that succeeded are still added to CreatedLines, but the
                        // dialog only closes when every row succeeds.
                        if (!success)
                        {
                            string localerrorMessage = lim.SKUIdentifier + ZALDETIA.StockUnitConfigurator.Resources.Strings.FailedToCreateAValidLineItem;
                            SetError(row, localerrorMessage);
                            errorMessage += localerrorMessage + Environment.NewLine;
                        }

                        if (success)
                        {
                            newLineNumber += m_oAppObject.AppConfig.LineNumberSeed;
                            CreatedLines.Add(lim);
                        }
                    }
                }

                if (!string.IsNullOrEmpty(errorMessage))
                //if gets error message
                {
                    MessageBox.Show(this, errorMessage, this.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }//if gets warning message
                else
                {
                    if (!String.IsNullOrEmpty(warningMessge))
                    //displays message to the user
                    {
                        MessageBox.Show(this, warningMessge, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }

                    StockUnitConfigurator.Properties.Settings.Default.FullTextSearch = btnFullText.Checked;
                    // Setting DialogResult closes the modal dialog. The full-text choice is stored
                    // only on a successful accept.
                    this.DialogResult = DialogResult.OK;
                }
            }
            catch (Exception ex)
            {
                // The list is nulled so a caller never sees a partly built set after an exception.
                CreatedLines = null;
                ErrorHandler oErrorHandler = new ZALDETIA.Errorhandler.ErrorHandler(ex);
                oErrorHandler.ShowDialog(this);
            }
            finally
            {
                Cursor.Current = cur;
            }
        }

        /// <summary>
        /// Null returns an empty string, and "abcdef" with a maximum of 4 returns "abcd". A
        /// negative maximum makes Substring throw.
        /// </summary>
        private string TrimString(string sString, int iMaxLength)
        {
            if (sString == null)
            {
                return String.Empty;
            }

            // Trim the string, if it is greater than the maximum length...
            if (sString.Length > iMaxLength)
            {
                sString = sString.Substring(0, iMaxLength);
            }

            return sString;
        }
        private void dgvStockUnits_RowValidating(object sender, DataGridViewCellCancelEventArgs e)
        {
            // SearchForStockUnit has to be done in this event to work around the problem of messageboxes and stuff being displayed
            // to the user multiple times...unfortunately, I couldn't find any other (non-hacky) way to ensure that this only
            // got called once.
            // The user has to be able to cancel a row, so having the value come back as Cancel should skip the rest of the
            // validate code in base grid.
            if (SearchForStockUnit(dgvStockUnits.Rows[e.RowIndex]) == SearchForStockUnitResult.CanceledByUser)
            {
                // Cancelling validation keeps the grid on this row; the SKU cell is selected so
                // the user can change the search.
                e.Cancel = true;
                dgvStockUnits[clmSKUNumber.Index, e.RowIndex].Selected = true;
            }
        }

        private void btnRemove_Click(object sender, EventArgs e)
        {
            // The uncommitted new row cannot be removed from Rows; DataGridView throws if it is.
            if (!dgvStockUnits.CurrentRow.IsNewRow)
            {
                dgvStockUnits.Rows.Remove(dgvStockUnits.CurrentRow);

                // Determine if any other rows in the grid still have errors...nothing
                // can be accepted if any errors exist.
                btnAccept.Enabled = !ErrorsExist();
            }
        }

        private void dgvStockUnits_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {

            // This will block any special rows from triggering searches.
            if (e.RowIndex < 0)
            {
                return;
            }

            // Ensure the quantity is a non-null positive whole number.
            if (e.ColumnIndex == clmQuantity.Index)
            {
                string sInput = Convert.ToString(this.dgvStockUnits[e.ColumnIndex, e.RowIndex].Value);

                if (!string.IsNullOrEmpty(sInput))
                {
                    int iValue = 0;

                    // Anything that is not a whole number above zero, such as "0", "-2", "2.5" or
                    // "abc", is reverted to m_iPrevQty. An empty entry is left as it is on an
                    // unresolved row and reverted on a resolved one.
                    if (int.TryParse(sInput, out iValue))
                    {
                        if (iValue <= 0)
                        {
                            ZALDETIABox.Show(
                                ZALDETIA.StockUnitConfigurator.Resources.Strings.ValueMustBeAValidIntegerGreaterThanZero,
                                ZALDETIA.StockUnitConfigurator.Resources.Strings.InvalidEntry);
                            this.dgvStockUnits.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = m_iPrevQty;
                            return;
                        }
                    }
                    else
                    {
                        ZALDETIABox.Show(
                            ZALDETIA.StockUnitConfigurator.Resources.Strings.ValueMustBeAValidIntegerGreaterThanZero,
                            ZALDETIA.StockUnitConfigurator.Resources.Strings.InvalidEntry);
                        this.dgvStockUnits.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = m_iPrevQty;
                        return;
                    }
                }
                else if (this.dgvStockUnits.Rows[e.RowIndex].Tag != null)
                {
                    this.dgvStockUnits.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = m_iPrevQty;
                }
            }
            // if search string is not changed,then no need of changing the cellstyle to white and value to null.
            else if (IsColumnSearchable(e.ColumnIndex))
            {
                // m_sPreviousSearchValue is captured in CellBeginEdit. Unchanged text leaves the
                // search cell and styles as they are.
                if (m_sPreviousSearchValue != Convert.ToString(this.dgvStockUnits[e.ColumnIndex, e.RowIndex].Value))
                {
                    if (string.IsNullOrEmpty(Convert.ToString(this.dgvStockUnits[e.ColumnIndex, e.RowIndex].Value)))
                    {
                        // Emptied text goes back to null so the NullValue placeholder shows again,
                        // with the cell's current back colour kept.
                        DataGridViewCellStyle cell = dgvStockUnits.Columns[e.ColumnIndex].DefaultCellStyle.Clone();
                        cell.BackColor = dgvStockUnits[e.ColumnIndex, e.RowIndex].Style.BackColor;
                        dgvStockUnits[e.ColumnIndex, e.RowIndex].Style = cell;
                        dgvStockUnits[e.ColumnIndex, e.RowIndex].Value = null;
                    }
                    else
                    {
                        // Changed, non-empty search text turns the search cell into a "Search..."
                        // button. The current back colour is kept, so an error tint stays visible.
                        DataGridViewCellStyle cell = dgvStockUnits.Columns[clmSearch.Index].DefaultCellStyle.Clone();
                        cell.BackColor = dgvStockUnits[e.ColumnIndex, e.RowIndex].Style.BackColor;
                        dgvStockUnits[clmSearch.Index, e.RowIndex] = new DataGridViewButtonCell();
                        dgvStockUnits[clmSearch.Index, e.RowIndex].Style = cell;

                        dgvStockUnits[clmSearch.Index, e.RowIndex].Value = "Search...";
                        // Tag is the marker CellContentClick checks; text cells created by
                        // SetError or ClearError carry no tag and never start a search.
                        dgvStockUnits[clmSearch.Index, e.RowIndex].Tag = true;
                    }
                }
                m_sPreviousSearchValue = string.Empty;          
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }

        private void dgvStockUnits_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            // This will block any special rows from triggering searches.
            if (e.RowIndex < 0)
            {
                return;
            }

            // This resets the cell colors in case the cell was empty, and subsequently was
            // assigned a funky color for upcoming editing.
            if (e.ColumnIndex == clmQuantity.Index)
            {
                if (e.RowIndex >= 0)
                {
                    if (this.dgvStockUnits.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null)
                    {
                        // TryParse sets m_iPrevQty to 0 when the old value is not an integer. A
                        // null cell keeps the value from the previous edit, which starts at 1.
                        int.TryParse(this.dgvStockUnits.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString(),
                                    out m_iPrevQty);
                    }
                }
            }
            else if (IsColumnSearchable(e.ColumnIndex))
            {
                // During editing the grid default style replaces the italic grey column style, so
                // typed text looks normal. The back colour is copied so an error tint survives.
                DataGridViewCellStyle cell = dgvStockUnits.DefaultCellStyle.Clone();
                cell.BackColor = dgvStockUnits[e.ColumnIndex, e.RowIndex].Style.BackColor;
                dgvStockUnits[e.ColumnIndex, e.RowIndex].Style = cell;

                if (dgvStockUnits[e.ColumnIndex, e.RowIndex].Value == null)
                {
                    // Null becomes empty so editing starts on blank text instead of the
                    // placeholder, and the end-edit comparison sees a string.
                    dgvStockUnits[e.ColumnIndex, e.RowIndex].Value = string.Empty;
                }
                m_sPreviousSearchValue = Convert.ToString(this.dgvStockUnits[e.ColumnIndex, e.RowIndex].Value);
            }

        }

        private void dgvStockUnits_UserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
        {
            // Deleting the new row is refused for the same reason.
            if (e.Row.IsNewRow)
            {
                e.Cancel = true;
                return;
            }

            // Determine if any other rows in the grid still have errors...nothing
            // can be accepted if any errors exist.
            // The row being deleted is still in the grid, so its own error is cleared first.
            e.Row.ErrorText = string.Empty;
            btnAccept.Enabled = !ErrorsExist();
        }

        private void dgvStockUnits_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex == clmSearch.Index && e.RowIndex > -1 && dgvStockUnits[e.ColumnIndex, e.RowIndex].Tag != null)
            {
                SearchForStockUnitResult status = SearchForStockUnit(dgvStockUnits.Rows[e.RowIndex]);

                if (status == SearchForStockUnitResult.CanceledByUser)
                {
                    dgvStockUnits[clmSKUNumber.Index, e.RowIndex].Selected = true;
                }
                else if (status == SearchForStockUnitResult.Success)
                {
                    // After a successful search, the SKU cell of the last row, the new row, is
                    // selected so entry continues there.
                    dgvStockUnits[clmSKUNumber.Index, dgvStockUnits.RowCount - 1].Selected = true;
                }
                else if (status == SearchForStockUnitResult.Error || status == SearchForStockUnitResult.NoResultsFound)
                {
                    // Failed searches keep the selection on the same row's SKU cell.
                    dgvStockUnits[clmSKUNumber.Index, e.RowIndex].Selected = true;
                }
            }
        }

        private void dgvStockUnits_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColumnIndex < 0)
            {
                return;
            }

            if (!dgvStockUnits[e.ColumnIndex, e.RowIndex].ReadOnly)
            {
                if (e.ColumnIndex == clmSKUNumber.Index ||
                    e.ColumnIndex == clmDescription.Index ||
                        e.ColumnIndex == clmQuantity.Index)
                {
                    // The true argument selects all existing text, so a single click starts an
                    // edit that overwrites the value.
                    dgvStockUnits.BeginEdit(true);
                }
            }
        }

        #endregion Event Handlers
    }
}
