/*
 * A dialog for building a list of stock units to add to a quote, one grid row per unit. The user
 * types part of a number or description; leaving the row or clicking its Search button runs a
 * wildcard search through a selection dialog. The chosen unit is loaded in full and stored in the
 * row's Tag, and its number and description cells are locked. Any row with error text is painted
 * in the error colour and disables Accept. Accept turns each resolved row into a line item master,
 * runs it through a configurator, collects the results in CreatedLines and closes with OK only
 * when no row failed.
 */
namespace ZALDETIA.StockUnitConfigurator
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    using ZALDETIA.ApplicationObject;
    using ZALDETIA.CallOldParadigm;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Brands;
    using ZALDETIA.CommonLibrary.StockUnits;
    using ZALDETIA.Errorhandler;
    using ZALDETIA.LocalDataAccess;
    using WeltaRia.ProgrammingPoints;
    using ZALDETIA.CommonLibrary.PerformanceData;
    using ZALDETIA.CommonLibrary.Quotation;
    using ZALDETIA.StockUnitDataAccess;

    /// <summary>
    /// Form for quickly entering a list of Stock Items to quote on
    /// </summary>
    public partial class frmStockUnitQuickEntry : Form
    {
        #region Member Variables

        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = @"CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/SKU_Configurator/The_Stock_Unit_Configurator1.htm";

        /// <summary>
        /// /////////// SKU Data Access ////////////////////
        ///</summary>
        private IStockUnitDataAccess m_oSKUDA;

        /// <summary>
        /// /////////// Local Data Access ////////////////////
        ///</summary>
        private clsDataAccess m_oLDA;

        /// <summary>
        /// /////////// Quote ////////////////////
        ///</summary>
        private clsQuotation m_oQuote;

        /// <summary>
        /// /////////// Configurator Info ////////////////////
        ///</summary>
        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// /////////// Client Info ////////////////////
        ///</summary>
        private ClientInfo m_oClientInfo;

        /// <summary>
        /// Flag for passing Local DA stuff to Child Apps
        /// </summary>
        private bool m_bLocalSKUDA;

        /// <summary>
        /// Init string for local DL for SKU for StockUnitViewer
        /// </summary>
        private string m_sSKUDAInitString;

        /// <summary>
        /// Quantity read in CellBeginEdit and written back by CellEndEdit when the new value is
        /// rejected. When the cell being edited was empty it is not updated, so it keeps the value
        /// from the previous edit, starting at 1.
        /// </summary>
        private int m_iPrevQty = 1;

        /// <summary>
        /// most recently selected Programming Points
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// /////////// Changed Color ////////////////////
        ///</summary>
        private Color c_ErrorColor = Color.MistyRose;

        /// <summary>
        /// Value of the number or description cell when editing began. CellEndEdit compares against
        /// it to decide whether the row needs a new Search button, then resets it to empty.
        /// </summary>
        private string m_sPreviousSearchValue;
        #endregion Member Variables

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the frmStockUnitQuickEntry class
        /// </summary>
        public frmStockUnitQuickEntry(clsQuotation Quote, clsApplicationObject AppObject, AProgrammingPoints ProgrammingPoints)
        {
            this.InitializeComponent();
            // Ties the form to a single help topic, shown through the caption help button.
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            // The full-text toggle is restored from user settings here and saved back only when
            // Accept closes the dialog.
            btnFullText.Checked = Properties.Settings.Default.FullTextSearch;

            // Manufacturer users search the remote SQL store directly. Everyone else uses local
            // data access, which is also handed the remote data access object.
            if (AppObject.User.Manufacturer)
            {
                SKURemoteDataAccessSQL SKUDataAccess = new SKURemoteDataAccessSQL();
                SKUDataAccess.Initialize(AppObject.RemoteDataAccessSQL.ConnectionString);
                m_bLocalSKUDA = false;
                // The flag and init string are passed on to the configurator in Accept so it can
                // open the same kind of SKU data access as this form.
                m_sSKUDAInitString = AppObject.RemoteDataAccessSQL.ConnectionString;
                this.m_oSKUDA = SKUDataAccess;
            }
            else
            {
                SKULocalDataAccess SKUDataAccess = new SKULocalDataAccess();

                System.Reflection.Assembly asm = System.Reflection.Assembly.GetExecutingAssembly();
                string sPath;
                // A configured debug path overrides the directory of the running assembly.
                if (!string.IsNullOrEmpty(AppObject.AppConfig.DebugAppPath))
                {
                    sPath = AppObject.AppConfig.DebugAppPath;
                }
                else
                {
                    sPath = System.IO.Path.GetDirectoryName(asm.Location);
                }

                SKUDataAccess.Initialize(sPath, AppObject.AppConfig);
                SKUDataAccess.RemoteDataAccess = AppObject.RemoteDataAccess;

                m_bLocalSKUDA = true;
                m_sSKUDAInitString = sPath;
                this.m_oSKUDA = SKUDataAccess;
            }

            // Adjust the layout based on the application configuraion settings
            if (AppObject.AppConfig.AllowSKUFileLookup == true)
            {
                this.clmActualPrice.Visible = true;
                this.clmListPrice.Visible = true;
                this.clmAvailable.Visible = true;

                clmSKUNumber.Width = 175;
                clmQuantity.Width = 60;
                clmActualPrice.Width = 80;
                clmListPrice.Width = 80;
                clmAvailable.Width = 60;
            }
            else
            {
                this.clmActualPrice.Visible = false;
                this.clmListPrice.Visible = false;
                this.clmAvailable.Visible = false;

                this.clmSKUNumber.Width = 250;
                this.clmQuantity.Width = 60;
            }

            // Folds the list price column's width into the actual price column, so with lookup on
            // the actual price becomes 80 + 80 = 160 wide and shows alone.
            if (AppObject.AppConfig.ShowOnlySKUPrice == true)
            {
                this.clmActualPrice.Width += this.clmListPrice.Width;
                this.clmListPrice.Visible = false;
            }

            if (!string.IsNullOrEmpty(AppObject.AppConfig.SKUPriceColumnName))
            {
                this.clmActualPrice.HeaderText = AppObject.AppConfig.SKUPriceColumnName;
            }

            // The designer header and title text hold format placeholders, filled with the
            // configured names in title case.
            this.clmSKUNumber.HeaderText = string.Format(this.clmSKUNumber.HeaderText, AppObject.AppConfig.SystemNameSKU.ToTitleCase());
            this.Text = string.Format(this.Text, AppObject.AppConfig.SystemNameStockUnit.ToTitleCase());

            // NullValue shows the search hint in any empty number or description cell. CellEndEdit
            // sets a cleared cell back to null so the hint reappears.
            this.clmSKUNumber.DefaultCellStyle.NullValue = AppObject.AppConfig.StockUnitSearchMessage;
            this.clmDescription.DefaultCellStyle.NullValue = AppObject.AppConfig.StockUnitSearchMessage;
            this.clmDescription.HeaderText = Resources.Strings.Description;

            m_oLDA = AppObject.LocalDataAccess;
            m_oQuote = Quote;
            m_oAppObject = AppObject;
            m_oProgrammingPoints = ProgrammingPoints;
            m_oClientInfo = m_oAppObject.DataAccess.GetConfiguratorClientInfo(Quote.ClientID);
        }
        #endregion Constructors

        #region Properties
        public LineItemMasterList CreatedLines { get; private set; }
        #endregion Properties

        #region Methods
        /// <summary>
        /// Prefers the quote's own token. When that is null or empty, it takes the first non-empty
        /// token among resolved rows, and returns the quote's value unchanged if no row has one.
        /// </summary>
        private string GetQuoteToken()
        {
            string token = m_oQuote.Token;

            if (string.IsNullOrEmpty(token))
            {
                foreach (DataGridViewRow row in dgvStockUnits.Rows)
                {
                    if (row.Tag != null && row.Tag is StockUnit)
                    {
                        StockUnit su = row.Tag as StockUnit;
                        if (!string.IsNullOrEmpty(su.Token))
                        {
                            token = su.Token;
                            break;
                        }
                    }
                }
            }
            return token;
        }

        /// <summary>
        /// True when any row, including the new-entry row, carries error text. Callers use it to
        /// decide whether Accept may be enabled again.
        /// </summary>
        private bool ErrorsExist()
        {
            bool bErrors = false;

            foreach (DataGridViewRow row in dgvStockUnits.Rows)
            {
                if (!string.IsNullOrEmpty(row.ErrorText))
                {
                    bErrors = true;
                    break;
                }
            }
            return bErrors;
        }

        private void SetError(DataGridViewRow row, string errorMessage)
        {
            SetError(row, errorMessage, SearchForStockUnitResult.Error);
        }

        /// <summary>
        /// Replaces the search cell with a plain text cell, which removes any Search button, and
        /// shows a short status there. The full message goes to the row's error text. None and
        /// Success leave the status blank. NoResultsFound strips every period, so "No results
        /// found." becomes "No results found". Each cell gets a cloned style so the shared default
        /// style is not tinted.
        /// </summary>
        private void SetError(DataGridViewRow row, string errorMessage, SearchForStockUnitResult status)
        {
            row.Cells[clmSearch.Index] = new DataGridViewTextBoxCell();
            string message = string.Empty;
            switch (status)
            {
                case SearchForStockUnitResult.Error:
                    message = Resources.Strings.Error;
                    break;
                case SearchForStockUnitResult.NoResultsFound:
                    message = Resources.Strings.NoResultsFound.Replace(".", "");
                    break;
                case SearchForStockUnitResult.CanceledByUser:
                    message = Resources.Strings.UserCanceled;
                    break;
                case SearchForStockUnitResult.None:
                case SearchForStockUnitResult.Success:
                    break;
                default:
                    message = Resources.Strings.UnknownError;
                    break;
            }

            row.Cells[clmSearch.Index].Value = message;
            row.ErrorText = errorMessage;
            foreach (DataGridViewCell cell in row.Cells)
            {
                DataGridViewCellStyle cellStyle = GetDefaultCellStyle(cell.ColumnIndex).Clone();
                cellStyle.BackColor = c_ErrorColor;
                cell.Style = cellStyle;
            }
            // A single error row is enough to block Accept; ClearError and row removal re-check
            // all rows.
            btnAccept.Enabled = false;
        }

        /// <summary>
        /// Undoes SetError: clears the row's error text, leaves an empty read-only search cell, and
        /// puts back the shared default styles. Accept is re-enabled only if no other row still has
        /// an error.
        /// </summary>
        private void ClearError(DataGridViewRow row)
        {
            row.ErrorText = string.Empty;
            row.Cells[clmSearch.Index] = new DataGridViewTextBoxCell();
            row.Cells[clmSearch.Index].ReadOnly = true;

            foreach (DataGridViewCell cell in row.Cells)
            {
                cell.Style = GetDefaultCellStyle(cell.ColumnIndex);
            }

            btnAccept.Enabled = !ErrorsExist();
        }

        /// <summary>
        /// The availability column keeps its own default style; every other column falls back to
        /// the grid's.
        /// </summary>
        private DataGridViewCellStyle GetDefaultCellStyle(int columnIndex)
        {
            if (columnIndex == clmAvailable.Index)
            {
                return clmAvailable.DefaultCellStyle;
            }
            else
            {
                return dgvStockUnits.DefaultCellStyle;
            }
        }

        /// <summary>
        /// Only the number and description columns drive searches and the Search button.
        /// </summary>
        private bool IsColumnSearchable(int columnIndex)
        {
            return (columnIndex == this.clmSKUNumber.Index || columnIndex == this.clmDescription.Index);
        }

        /// <summary>
        /// Runs the search for one row and returns what happened. A row whose Tag is set is already
        /// resolved and returns None without searching. Rows with neither number nor description
        /// return Error.
        /// </summary>
        private SearchForStockUnitResult SearchForStockUnit(DataGridViewRow row)
        {
            SearchForStockUnitResult result = SearchForStockUnitResult.None;
            if (row.Tag != null)
            {
                return result;
            }

            string number = Convert.ToString(row.Cells[clmSKUNumber.Index].Value);
            string description = Convert.ToString(row.Cells[clmDescription.Index].Value);

            if (!string.IsNullOrEmpty(number) || !string.IsNullOrEmpty(description))
            {
                // Turns the input into a prefix match, for example "AB12" becomes "AB12*".
                // Full-text mode leaves the description as typed.
                if (!string.IsNullOrEmpty(number)
                        && !number.EndsWith("*"))
                {
                    number += "*";
                }

                if (!btnFullText.Checked
                        && !string.IsNullOrEmpty(description)
                        && !description.EndsWith("*"))
                {
                    description += "*";
                }

                // Empty cells become empty strings rather than null, so they no longer show the
                // search hint.
                if (row.Cells[clmDescription.Index].Value == null)
                {
                    row.Cells[clmDescription.Index].Value = string.Empty;
                }

                if (row.Cells[clmSKUNumber.Index].Value == null)
                {
                    row.Cells[clmSKUNumber.Index].Value = string.Empty;
                }

                StockUnitDescriptionSearchOptions searchOptions = new StockUnitDescriptionSearchOptions();
                searchOptions.FullTextSearch = btnFullText.Checked;
                searchOptions.SKULevel = 0;
                searchOptions.ClientInfo = this.m_oClientInfo;
                searchOptions.ParentClientSKUs = true;
                searchOptions.SKUNumber = number;
                searchOptions.LineDescription = description;
                searchOptions.OnlyReturnEffectiveDatePassingUnits = true;
                searchOptions.PageSize = m_oAppObject.AppConfig.PageSizeForStockUnitSearch;
                searchOptions.PageNumber = 1;
                searchOptions.Token = GetQuoteToken();

                if (m_oQuote.BrandsAllowed != null)
                {
                    searchOptions.BrandIDs = m_oQuote.BrandsAllowed.ToArray();
                }

                // The selection form's state is checked before it is shown. An error message marks
                // the row, a preselected match is added directly, and zero total pages means
                // nothing matched. Only otherwise does the user pick from the list.
                using (frmSelectMatchingStockUnit frmSelect = new frmSelectMatchingStockUnit(m_oAppObject, m_oQuote, m_oSKUDA, searchOptions, this.m_oProgrammingPoints))
                {
                    frmSelect.Icon = this.Icon;
                    if (!string.IsNullOrEmpty(frmSelect.ErrorMessage))
                    {
                        SetError(row, frmSelect.ErrorMessage);
                    }
                    else if (frmSelect.SelectedStockUnitDescription != null)
                    {
                        result = AddStockUnit(frmSelect.SelectedStockUnitDescription, row);
                    }
                    else if (searchOptions.TotalPages == 0)
                    {
                        result = SearchForStockUnitResult.NoResultsFound;
                        SetError(row, string.Format(Resources.Strings.NoStockUnitInformationFound, m_oAppObject.AppConfig.SystemNameStockUnit), result);
                    }
                    else
                    {
                        DialogResult dr = frmSelect.ShowDialog();
                        if (dr == DialogResult.Cancel)
                        {
                            // A cancel leaves the row unmarked; RowValidating uses this result to
                            // keep the user in the row.
                            result = SearchForStockUnitResult.CanceledByUser;
                        }
                        else if (dr == DialogResult.OK && frmSelect.SelectedStockUnitDescription != null)
                        {
                            result = AddStockUnit(frmSelect.SelectedStockUnitDescription, row);
                        }
                        else
                        {
                            result = SearchForStockUnitResult.Error;
                            if (!string.IsNullOrEmpty(frmSelect.ErrorMessage))
                            {
                                SetError(row, frmSelect.ErrorMessage);
                            }
                            else
                            {
                                SetError(row, string.Format(Resources.Strings.NoStockUnitInformationFound, m_oAppObject.AppConfig.SystemNameStockUnit));
                            }
                        }
                    }
                }
            }
            else
            {
                result = SearchForStockUnitResult.Error;
                // An empty last row is not marked as an error, though it still returns Error.
                if (row.Index < (dgvStockUnits.Rows.Count - 1))
                {
                    SetError(row, Resources.Strings.NumberOrDescriptionMustBeEntered);
                }
            }

            return result;
        }

        /// <summary>
        /// Loads the full unit by SKU ID and brand. It fills the number, a default quantity of "1"
        /// if none was entered, pricing when lookup is on, and the override description if present,
        /// else the original. Setting Tag marks the row resolved, so later searches skip it and
        /// Accept picks it up.
        /// </summary>
        private SearchForStockUnitResult AddStockUnit(StockUnitDescription stockUnitDescription, DataGridViewRow row)
        {
            SearchForStockUnitResult result = SearchForStockUnitResult.None;
            StockUnit fullStockUnit = m_oSKUDA.GetStockUnit(stockUnitDescription.SKUID, stockUnitDescription.BrandID);
            if (fullStockUnit != null)
            {
                row.Cells[clmSKUNumber.Index].Value = fullStockUnit.SKUNumber;
                row.Cells[clmSKUNumber.Index].ReadOnly = true;
                if (string.IsNullOrEmpty(Convert.ToString(row.Cells[clmQuantity.Index].Value)))
                {
                    row.Cells[clmQuantity.Index].Value = "1";
                }

                if (this.m_oAppObject.AppConfig.AllowSKUFileLookup == true)
                {
                    this.SetSKUPricing(fullStockUnit, row.Index);
                }

                string fullDescription = (string.IsNullOrEmpty(fullStockUnit.OverrideDescription)) ? fullStockUnit.OriginalDescription : fullStockUnit.OverrideDescription;
                // Collapses every line break to a space, for example "Frame\r\nWhite" becomes
                // "Frame White".
                fullDescription = fullDescription.Replace("\r\n", " ").Replace("\r", " ").Replace("\n", " ");   // will prevent blank lines on quote
                row.Cells[clmDescription.Index].Value = fullDescription;
                row.Cells[clmDescription.Index].ReadOnly = true;
                row.Tag = fullStockUnit;

                ClearError(row);
                result = SearchForStockUnitResult.Success;
            }
            else
            {
                result = SearchForStockUnitResult.Error;
                // The unit could not be loaded, so the row is marked with the searched SKU number.
                SetError(row, string.Format(Resources.Strings.FullInformationCouldNotBeLoaded, stockUnitDescription.SKUNumber));
            }
            return result;
        }

        // accept and commit selected items to the Quote.
        private void btnAccept_Click(object sender, EventArgs e)
        {
            // Builds one line item per resolved row, in grid order. Line numbers start at the
            // quote's next number and advance by LineNumberSeed only after a success. With next 10
            // and seed 10, three good rows get 10, 20 and 30, and a failed row uses no number.
            System.Windows.Forms.Cursor oCursor = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;
            
            try
            {
                int iLineNumber = this.m_oQuote.NextLineItemMasterNumber;
                this.CreatedLines = new LineItemMasterList();
                string sLinesWithError = string.Empty;
                string sLinesWithWarning = string.Empty;
                
                foreach (DataGridViewRow row in dgvStockUnits.Rows)
                {
                    if (row.Tag != null && row.Tag is StockUnit)
                    {
                        StockUnit su = row.Tag as StockUnit;

                        ConfiguratorStruct cs = null;

                        // Normal stock units use the newest window and door configurator, and every other
                        // type uses the newest AdHoc one.
                        if (su.ConfiguratorTypeEnumerated == StockUnitConfiguratorTypes.WindowAndDoor)
                        {
                            cs = this.m_oLDA.GetNewestVersion(this.m_oLDA.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor));
                        }
                        else
                        {
                            cs = this.m_oLDA.GetNewestVersion(this.m_oLDA.GetConfiguratorID(ConfiguratorTypes.PDCore));
                        }

                        // The quantity is read from the cell at index 1 and converted to an
                        // integer.
                        clsLineItemMaster lim = new StockUnitBusinessLogic().CreateLineItemMasterForStockUnit(su, iLineNumber, Convert.ToInt32(row.Cells[1].Value), cs);

                        if (this.m_oAppObject != null && this.m_oAppObject.AppConfig != null)
                        {
                            lim.CallConfiguratorOnQtyChange = this.m_oAppObject.AppConfig.CallConfiguratorOnQtyChange;
                        }
                        else
                        {
                            lim.CallConfiguratorOnQtyChange = false;
                        }

                        this.m_oLDA.GetBrandsAllowed(BrandFilterType.Configure, this.m_oAppObject.User.UserID, this.m_oQuote.ClientID, true);

                        CallConfigurator oCallConfigurator = new CallConfigurator(cs, this.m_oAppObject, this.m_oProgrammingPoints, this.m_oQuote, null);
                        oCallConfigurator.ParentWindowHandle = this.Handle;
                        
                        ConfiguratorStructList oCfgStructs = this.m_oLDA.GetAllConfigurators(true, false);

                        // Configurators are keyed by their ID. Hashtable.Add throws on a repeated
                        // ID, which lands in the catch below.
                        Hashtable configurators = new Hashtable();
                        foreach (ConfiguratorStruct currentCfg in oCfgStructs)
                        {
                            configurators.Add(currentCfg.ConfiguratorID, currentCfg);
                        }
                        
                        CallConfigurator callConfigurator = new CallConfigurator(cs, this.m_oAppObject, this.m_oProgrammingPoints, this.m_oQuote, configurators);
                        callConfigurator.ParentWindowHandle = this.Handle;
                        callConfigurator.UseLatestPK = true;
                        bool bSuccess = callConfigurator.NewLineItemMasterFromStockUnit(ref lim, this.m_bLocalSKUDA, this.m_sSKUDAInitString);
                        
                        // A failed row is marked with an error, which also disables Accept, and
                        // the loop goes on to the remaining rows.
                        if (!bSuccess)
                        {
                            string sLineWithError = su.ToString() + Resources.Strings.FailedToCreateAValidLineItem;
                            this.SetError(row, sLineWithError);
                            sLinesWithError += sLineWithError + Environment.NewLine;
                        }
                        else if (lim.ClientSKUID != su.SKUID)
                        {
                            sLinesWithWarning = sLinesWithWarning + string.Format(su.ToString() + Resources.Strings.CreatedALineItemButDidNotApplyTheStockUnitOverrides, this.m_oAppObject.AppConfig.SystemNameStockUnit.ToLower()) + Environment.NewLine;

                            if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
                            {
                                CustomCodeInfo oCustomCodeInfo = new CustomCodeInfo();
                                oCustomCodeInfo.Operation = "Stock Unit Mismatch";
                                oCustomCodeInfo.AdditionalInfo01 = this.TrimString(this.m_oClientInfo.IntegrationID, 100);
                                oCustomCodeInfo.AdditionalInfo02 = this.TrimString(su.ToString(), 100);
                                oCustomCodeInfo.AdditionalInfo03 = this.m_oQuote.QuotationID.ToString();
                                oCustomCodeInfo.AdditionalInfo04 = this.TrimString(this.m_oAppObject.User.UserName, 100);
                                AddPerformanceDataStatic.AddPerformanceDataObject.UpdatePerformanceData(oCustomCodeInfo);
                            }
                        }

                        // Only successful lines are kept. If other rows failed the dialog stays
                        // open, and the next Accept rebuilds CreatedLines from scratch.
                        if (bSuccess)
                        {
                            iLineNumber += m_oAppObject.AppConfig.LineNumberSeed;
                            this.CreatedLines.Add(lim);
                        }
                    }
                }
                
                // Any error keeps the dialog open with the error list. Warnings are shown only
                // when nothing failed, followed by saving the toggle and closing with OK.
                if (!string.IsNullOrEmpty(sLinesWithError))
                {
                    MessageBox.Show(this, sLinesWithError, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                else
                {
                    if (!string.IsNullOrEmpty(sLinesWithWarning))
                    {
                        MessageBox.Show(this, sLinesWithWarning, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                    
                    Properties.Settings.Default.FullTextSearch = btnFullText.Checked;
                    DialogResult = DialogResult.OK;
                }
            }
            catch (Exception ex)
            {
                // On an exception CreatedLines is cleared so partial results are not used, and the
                // dialog stays open.
                using (ErrorHandler errorForm = new ErrorHandler(ex))
                {
                    this.CreatedLines = null;
                    errorForm.ShowDialog(this);
                }
            }
            finally
            {
                // Restores the cursor that was active before Accept, whether or not an exception
                // occurred.
                Cursor.Current = oCursor;
            }
        }

        /// <summary>
        /// Null becomes empty, and longer text is cut. For example "abcdef" with a limit of 4 gives
        /// "abcd".
        /// </summary>
        private string TrimString(string sString, int iMaxLength)
        {
            if (sString == null)
            {
                return string.Empty;
            }

            if (sString.Length > iMaxLength)
            {
                sString = sString.Substring(0, iMaxLength);
            }

            return sString;
        }

        private void dgvStockUnits_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
        }

        /// <summary>
        /// Leaving a row triggers its search. Only a user cancel keeps focus in the row, with the
        /// number cell selected; errors and no-result rows may be left and stay marked.
        /// </summary>
        private void dgvStockUnits_RowValidating(object sender, DataGridViewCellCancelEventArgs e)
        {
            if (SearchForStockUnit(dgvStockUnits.Rows[e.RowIndex]) == SearchForStockUnitResult.CanceledByUser)
            {
                e.Cancel = true;
                dgvStockUnits[clmSKUNumber.Index, e.RowIndex].Selected = true;
            }
        }

        private void btnRemove_Click(object sender, EventArgs e)
        {
            // The new-entry row cannot be removed. After a removal Accept is re-checked, since the
            // removed row may have been the last one with an error.
            if (!dgvStockUnits.CurrentRow.IsNewRow)
            {
                dgvStockUnits.Rows.Remove(dgvStockUnits.CurrentRow);
                btnAccept.Enabled = !ErrorsExist();
            }
        }

        /// <summary>
        /// Pricing is filled in only when the AfterSKUSelection programming point returns true. For
        /// an available unit, list price is the sell price, and actual price is the sale price when
        /// above zero, else the sell price. With sell 12.5 and sale 0, both show "$12.50".
        /// </summary>
        private void SetSKUPricing(StockUnit SU, int Index)
        {
            AfterSKUSelectionParameters asp = new AfterSKUSelectionParameters(SU.SKUNumber, this.m_oAppObject, SU.BrandID);

            bool bOverride = this.m_oProgrammingPoints.AfterSKUSelection(asp);

            if (bOverride)
            {
                this.dgvStockUnits.Rows[Index].Cells[this.clmAvailable.Index].Value = asp.Available;

                if (asp.Available == true)
                {
                    this.dgvStockUnits.Rows[Index].Cells[this.clmListPrice.Index].Value = "$" + string.Format("{0:0.00}", asp.SellPrice);

                    if (asp.SalePrice > 0)
                    {
                        this.dgvStockUnits.Rows[Index].Cells[this.clmActualPrice.Index].Value = "$" + string.Format("{0:0.00}", asp.SalePrice);
                    }
                    else
                    {
                        this.dgvStockUnits.Rows[Index].Cells[this.clmActualPrice.Index].Value = "$" + string.Format("{0:0.00}", asp.SellPrice);
                    }
                }
            }
        }

        private void dgvStockUnits_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            // Header-row edits have nothing to check.
            if (e.RowIndex < 0)
            {
                return;
            }

            // An empty quantity is left as it is on an unresolved row and restored on a resolved
            // one. A non-number or a value of zero or less is replaced by the value captured in
            // CellBeginEdit.
            if (e.ColumnIndex == this.clmQuantity.Index)
            {
                string newQty = Convert.ToString(dgvStockUnits[e.ColumnIndex, e.RowIndex].Value);
                int integerValue = 0;

                if (!string.IsNullOrEmpty(newQty))
                {
                    if (int.TryParse(newQty, out integerValue))
                    {
                        if (integerValue <= 0)
                        {
                            ZALDETIABox.Show(Resources.Strings.ValueMustBeAValidIntegerGreaterThanZero, Resources.Strings.InvalidEntry);
                            dgvStockUnits.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = this.m_iPrevQty;
                        }
                    }
                    else
                    {
                        ZALDETIABox.Show(Resources.Strings.ValueMustBeAValidIntegerGreaterThanZero, Resources.Strings.InvalidEntry);
                        dgvStockUnits.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = this.m_iPrevQty;
                    }
                }
                else if (dgvStockUnits.Rows[e.RowIndex].Tag != null)
                {
                    dgvStockUnits.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = this.m_iPrevQty;
                }
            }
            else if (this.IsColumnSearchable(e.ColumnIndex) == true)
            {
                // Only a changed value matters. A cleared cell gets its column style back, keeping
                // the current background, and is set to null so the hint shows. Any other text
                // turns the search cell into a "Search..." button, with a cell Tag that
                // CellContentClick requires before searching.
                if (this.m_sPreviousSearchValue != Convert.ToString(dgvStockUnits[e.ColumnIndex, e.RowIndex].Value))
                {
                    if (string.IsNullOrEmpty(Convert.ToString(dgvStockUnits[e.ColumnIndex, e.RowIndex].Value)) == true)
                    {
                        DataGridViewCellStyle dcs = dgvStockUnits.Columns[e.ColumnIndex].DefaultCellStyle.Clone();
                        dcs.BackColor = dgvStockUnits[e.ColumnIndex, e.RowIndex].Style.BackColor;

                        dgvStockUnits[e.ColumnIndex, e.RowIndex].Style = dcs;
                        dgvStockUnits[e.ColumnIndex, e.RowIndex].Value = null;
                    }
                    else
                    {
                        DataGridViewCellStyle dcs = this.dgvStockUnits.Columns[this.clmSearch.Index].DefaultCellStyle.Clone();
                        dcs.BackColor = this.dgvStockUnits[e.ColumnIndex, e.RowIndex].Style.BackColor;

                        this.dgvStockUnits[this.clmSearch.Index, e.RowIndex] = new DataGridViewButtonCell();
                        this.dgvStockUnits[this.clmSearch.Index, e.RowIndex].Style = dcs;
                        this.dgvStockUnits[this.clmSearch.Index, e.RowIndex].Value = "Search...";
                        this.dgvStockUnits[this.clmSearch.Index, e.RowIndex].Tag = true;
                    }
                }

                m_sPreviousSearchValue = string.Empty;
            }
        }

        /// <summary>
        /// Captures the state CellEndEdit compares against. For quantity, that is the current
        /// value; for number and description, the text at the start of the edit.
        /// </summary>
        private void dgvStockUnits_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            if (e.RowIndex < 0)
            {
                return;
            }
            
            if ((e.ColumnIndex == clmQuantity.Index) && e.RowIndex >= 0)
            {
                if (dgvStockUnits.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null)  // if Null then qty was never entered or left cell in error state
                {
                    int.TryParse(dgvStockUnits.Rows[e.RowIndex].Cells[e.ColumnIndex].Value.ToString(), out m_iPrevQty);
                }
            }
            else if (this.IsColumnSearchable(e.ColumnIndex) == true)
            {
                // Applies the grid's default style but keeps the current background, so an error
                // tint survives editing.
                DataGridViewCellStyle dcs = this.dgvStockUnits.DefaultCellStyle.Clone();
                dcs.BackColor = this.dgvStockUnits[e.ColumnIndex, e.RowIndex].Style.BackColor;
                dgvStockUnits[e.ColumnIndex, e.RowIndex].Style = dcs;

                if (dgvStockUnits[e.ColumnIndex, e.RowIndex].Value == null)
                {
                    // Null becomes empty so the text recorded next compares equal to an unchanged
                    // cell's value in CellEndEdit.
                    dgvStockUnits[e.ColumnIndex, e.RowIndex].Value = string.Empty;
                }

                m_sPreviousSearchValue = Convert.ToString(dgvStockUnits[e.ColumnIndex, e.RowIndex].Value);
            }
        }

        /// <summary>
        /// The new-entry row cannot be deleted. For other rows the error text is cleared first
        /// because the row is still in the collection during this event, and ErrorsExist would
        /// otherwise count it.
        /// </summary>
        private void dgvStockUnits_UserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
        {
            if (e.Row.IsNewRow == true)
            {
                e.Cancel = true;
                return;
            }
            e.Row.ErrorText = string.Empty;
            btnAccept.Enabled = !ErrorsExist();
        }

        private void dgvStockUnits_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // Only search cells with a Tag, set when the Search button is added, start a search.
            // Clicks on plain status cells are ignored.
            if (e.ColumnIndex == clmSearch.Index && e.RowIndex > -1 && dgvStockUnits[e.ColumnIndex, e.RowIndex].Tag != null)
            {
                SearchForStockUnitResult result = SearchForStockUnit(dgvStockUnits.Rows[e.RowIndex]);
                if (result == SearchForStockUnitResult.CanceledByUser)
                {
                    dgvStockUnits[clmSKUNumber.Index, e.RowIndex].Selected = true;
                }
                else if (result == SearchForStockUnitResult.Success)
                {
                    // After a successful search, selection moves to the number cell of the last
                    // row, ready for the next entry.
                    dgvStockUnits[clmSKUNumber.Index, dgvStockUnits.RowCount - 1].Selected = true;
                }
                else if (result == SearchForStockUnitResult.Error || result == SearchForStockUnitResult.NoResultsFound)
                {
                    dgvStockUnits[clmSKUNumber.Index, e.RowIndex].Selected = true;
                }
            }
        }

        /// <summary>
        /// A single click starts editing in an editable number, description or quantity cell.
        /// Number and description are read-only once a row is resolved, so clicks there do nothing.
        /// </summary>
        private void dgvStockUnits_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColumnIndex < 0)
            {
                return;
            }

            if (!dgvStockUnits[e.ColumnIndex, e.RowIndex].ReadOnly
                    && (e.ColumnIndex == clmSKUNumber.Index || e.ColumnIndex == clmDescription.Index || e.ColumnIndex == clmQuantity.Index))
            {
                dgvStockUnits.BeginEdit(true);
            }
        }
        #endregion Methods

        #region Nested Types
        /// <summary>
        /// Outcome of a row search. SetError uses it to pick the status text, and the grid handlers
        /// use it to decide where selection goes. None means the row was already resolved.
        /// </summary>
        private enum SearchForStockUnitResult 
        {
            None,
            Success,
            Error,
            CanceledByUser,
            NoResultsFound
        };
        #endregion Nested Types

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Closes without touching CreatedLines or saving the full-text setting.
            this.DialogResult = DialogResult.Cancel;
        }
    }
}
