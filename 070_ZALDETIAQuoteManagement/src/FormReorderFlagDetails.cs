/*
 * Collects reorder details for one line item master: the previous order number, which lines of
 * that order are being reordered, defect text and requester contact data. Initialize must run
 * before the form is shown, because Load and every handler read the objects it stores. On load,
 * and again on each search, the previous order's invoiced lines are looked up through one of two
 * data-access paths chosen by User.Manufacturer. If they are found, the grid holds read-only rows
 * whose Tag carries a LineItemMasterReorderLine. If not, the grid switches to manual entry. Accept
 * validates the input, writes it into ReorderDetails and calls the AfterReorderFlagDetailsChanged
 * hook.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;

namespace ZALDETIA.QuoteManagement
{
    public partial class FormReorderFlagDetails : Form
    {
        /// <summary>
        /// Provides the standard F1 and title-bar help topic. btnHelp uses a separate text viewer
        /// instead.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// These four references are set only by Initialize and stay null until it is called.
        /// </summary>
        private CommonLibrary.Quotation.clsQuotation m_oQuote;
        private CommonLibrary.Quotation.clsLineItemMaster m_oLineItemMaster;
        private ApplicationObject.clsApplicationObject m_oAppObject;
        private ParadigmPlus.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Kept so EnableManualReorderLines can combine read-only mode with manual-entry mode.
        /// </summary>
        private bool m_bReadOnly;
        /// <summary>
        /// True while code fills or reselects dgvLineItems. It stops dgvLineItems_SelectionChanged
        /// from making a remote query for every row added or selected.
        /// </summary>
        private bool m_bLoading;
        /// <summary>
        /// True when the grid rows came from the invoiced lookup, so their Tags carry previous line
        /// item master IDs; false in manual-entry mode. Only EnableManualReorderLines changes it.
        /// </summary>
        private bool m_bInvoicedLinesLoaded;

        public FormReorderFlagDetails()
        {
            InitializeComponent();

            // Setup the Help provider object.
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;

            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            // With the Topic navigator, the keyword is opened as a topic path inside the help
            // namespace file.
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);    
        }

        /// <summary>
        /// Stores the collaborators and applies read-only mode. Call it before ShowDialog, because
        /// the Load handler and the button handlers use every field set here.
        /// </summary>
        public void Initialize(
            bool readOnly,
            CommonLibrary.Quotation.clsQuotation quote,
            CommonLibrary.Quotation.clsLineItemMaster lineItemMaster,
            ApplicationObject.clsApplicationObject appObject,
            ParadigmPlus.ProgrammingPoints.AProgrammingPoints programmingPoints)
        {
            this.Icon = appObject.AppConfig.ApplicationIconActual;
            m_bReadOnly = readOnly;
            m_oQuote = quote;
            m_oLineItemMaster = lineItemMaster;
            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoints;

            // Set the tool tip on txtDescription to a custom message if there is one.
            if (!string.IsNullOrEmpty(appObject.AppConfig.ReorderFlagDescriptionBoxToolTip))
            {
                ToolTip tt = new ToolTip();
                tt.SetToolTip(txtDescription, appObject.AppConfig.ReorderFlagDescriptionBoxToolTip);
            }

            // Disables the input controls and Accept, but leaves Cancel and Help enabled so a
            // read-only form can still be closed.
            SetFormReadOnly(readOnly);
        }

        private void FormReorderFlagDetails_Load(object sender, EventArgs e)
        {
            // Runs after Initialize, so the quote, line item master and user data are all
            // available here.
            LoadReorderDetails();
        }

        private void btnSearchQuotes_Click(object sender, EventArgs e)
        {
            // Leaving the text box for this button normally raises
            // txtPreviousOrderNumber_Validating first, which lets an empty value through. This
            // check catches that case. A whitespace-only entry is not caught here.
            if (this.txtPreviousOrderNumber.Text == string.Empty)
            {
                MessageBox.Show(QuoteManagementResources.Strings.EnterA9Or10DigitOrderNumber, QuoteManagementResources.Strings.ReorderFlagDetailsTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // Set before clearing so the selection changes caused by Clear and by adding rows do
            // not trigger LoadOtherPreviousLineItems.
            m_bLoading = true;
            // Removes the earlier results so a new search replaces them instead of appending to
            // them.
            this.dgvLineItems.Rows.Clear();

            // Look for invoiced quote records that match.
            if (FindInvoicedQuoteLines(this.txtPreviousOrderNumber.Text))
            {
                // Invoiced rows were found: the grid becomes read-only, its add row is removed,
                // and m_bInvoicedLinesLoaded becomes true.
                EnableManualReorderLines(false);
            }
            else
            {
                MessageBox.Show(QuoteManagementResources.Strings.PreviousOrderNotFoundMessage, QuoteManagementResources.Strings.ReorderFlagDetailsTitle);
                txtPreviousOrderNumber.Focus();
                txtPreviousOrderNumber.SelectAll();

                // Allow manual entry of line numbers...
                EnableManualReorderLines(true);
            }

            m_bLoading = false;
        }

        private void btnHelp_Click(object sender, EventArgs e)
        {
            CommonLibrary.FormTextBoxMessage frmHelpView = new CommonLibrary.FormTextBoxMessage();
            // The viewer is shown only when InitializeFromFile returns true. The two numbers are
            // passed straight to that call.
            if (frmHelpView.InitializeFromFile(m_oAppObject.AppConfig.ReorderDetailsHelpFile, QuoteManagementResources.Strings.ReorderDetailsHelpTitle, this.Icon, 600, 500) == true)
            {
                frmHelpView.ShowDialog(this);
            }
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            // Holds one message per missing or invalid item; an empty list means the input can be
            // saved.
            List<string> E = ValidateData();

            if (E.Count == 0)
            {
                // Create a new re-order line if needed.
                if (m_oLineItemMaster.ReorderDetails == null)
                {
                    // The first save on this line item master creates the details object; later
                    // saves overwrite it.
                    m_oLineItemMaster.ReorderDetails = new CommonLibrary.Quotation.LineItemMasterReorderDetails();
                }

                // Copy the data..
                m_oLineItemMaster.ReorderDetails.PreviousOrderNumber = txtPreviousOrderNumber.Text.Trim();
                m_oLineItemMaster.ReorderDetails.SerialNumber = this.txtSerialNumber.Text.Trim();
                m_oLineItemMaster.ReorderDetails.DefectDescription = txtDescription.Text.Trim();
                m_oLineItemMaster.ReorderDetails.AdditionalComments = this.txtAdditionalComments.Text.Trim();
                m_oLineItemMaster.ReorderDetails.ContactPerson = txtContactPerson.Text.Trim();
                m_oLineItemMaster.ReorderDetails.OfficePhone = txtOfficePhone.Text.Trim();
                m_oLineItemMaster.ReorderDetails.CellPhone = txtCellPhone.Text.Trim();
                m_oLineItemMaster.ReorderDetails.Email = txtEmail.Text.Trim();
                // The lines are rebuilt from the current selection, so lines that were deselected
                // are dropped.
                m_oLineItemMaster.ReorderDetails.ReorderLines.Clear();

                // put the selected lines into the Re-Order line.
                int nMajorLineNumber;
                int nMinorLineNumber;
                CommonLibrary.Quotation.LineItemMasterReorderLine oNewReorderLine;

                // ReorderLines follows the order of the SelectedRows collection, not the order of
                // rows in the grid.
                foreach (DataGridViewRow oRow in dgvLineItems.SelectedRows)
                {
                    if (!(oRow.IsNewRow))
                    {
                        int.TryParse(oRow.Cells[0].Value.ToString(), out nMajorLineNumber);
                        int.TryParse(oRow.Cells[1].Value.ToString(), out nMinorLineNumber);

                        oNewReorderLine = new CommonLibrary.Quotation.LineItemMasterReorderLine();
                        oNewReorderLine.PreviousMajorLineNumber = nMajorLineNumber;
                        oNewReorderLine.PreviousMinorLineNumber = nMinorLineNumber;
                        oNewReorderLine.PreviousLineDescription = oRow.Cells[2].Value.ToString();

                        // Save the LIM ID if we have it.
                        if (m_bInvoicedLinesLoaded && oRow.Tag != null)
                        {
                            oNewReorderLine.PreviousLineItemMasterID = ((CommonLibrary.Quotation.LineItemMasterReorderLine)oRow.Tag).PreviousLineItemMasterID;
                        }

                        m_oLineItemMaster.ReorderDetails.ReorderLines.Add(oNewReorderLine);
                    }
                }

                // Allow customization code to do something with the reorder info.
                ParadigmPlus.ProgrammingPoints.AfterReorderFlagDetailsChangedParameter oParameter =
                    new ParadigmPlus.ProgrammingPoints.AfterReorderFlagDetailsChangedParameter(m_oAppObject, m_oQuote);
                // Called only after ReorderDetails is fully rebuilt, so the hook sees the final
                // values. Its ReorderLine property receives the whole line item master.
                oParameter.ReorderLine = m_oLineItemMaster;
                m_oProgrammingPoints.AfterReorderFlagDetailsChanged(oParameter);
            }
            else
            {
                // btnAccept has DialogResult.OK set in InitializeComponent. Without this reset,
                // the dialog would close even when the input is invalid.
                this.DialogResult = DialogResult.None;

                StringBuilder sbErrorMessage;
                // Builds an RTF document: a bold, underlined header at \fs16, which is 8 point
                // because RTF counts font size in half-points. Each error follows on its own line.
                sbErrorMessage = new StringBuilder("{\\rtf1\\ansi \\fs16 {\\b\\ul " + QuoteManagementResources.Strings.ReorderDetailsHeaderErrorMessage + "} \\line");
                foreach (string sError in E)
                {
                    sbErrorMessage.Append(@"\line {" + sError + "}");
                }
                sbErrorMessage.Append(@"}");

                GeneralUI.FormRichTextMessage dlg = new GeneralUI.FormRichTextMessage(sbErrorMessage.ToString(), CommonLibraryResources.Strings.InvalidDataTitle, this.Icon);
                dlg.ShowDialog();
            }
        }

        /// <summary>
        /// Only meaningful for invoiced rows, because other reorders are found through the line
        /// item master IDs held in each row's Tag.
        /// </summary>
        private void dgvLineItems_SelectionChanged(object sender, EventArgs e)
        {
            // Don't fire for each item loaded if loading previous lines...
            if (m_bLoading == false && m_bInvoicedLinesLoaded == true)
            {
                LoadOtherPreviousLineItems();
            }
        }

        private void txtPreviousOrderNumber_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Skipping validation when Cancel has focus lets the user close the form without
            // entering a valid number. An empty value is also allowed here; ValidateData rejects
            // it later.
            if (this.btnCancel.Focused || this.txtPreviousOrderNumber.Text == string.Empty)
            {
                e.Cancel = false;
                return;
            }

            // Only 9 or 10 characters pass, apart from the labor keyword. For example, "123456789"
            // is accepted and an 8-character entry is rejected.
            if ((this.txtPreviousOrderNumber.Text.Length < 9 || this.txtPreviousOrderNumber.Text.Length > 10) &&
                this.txtPreviousOrderNumber.Text.ToUpper() != "NALABOR")
            {
                MessageBox.Show(QuoteManagementResources.Strings.OrderNumberMustBe9Or10DigitsLong, QuoteManagementResources.Strings.ReorderFlagDetailsTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                txtPreviousOrderNumber.Focus();
                txtPreviousOrderNumber.SelectAll();
                e.Cancel = true;
                return;
            }

            // Do we need to check for a mix of warranty and non-warranty orders?
            if (this.m_oAppObject.AppConfig.CheckFirstCharacterOfWarrantyPONumber)
            {
                // The previous order and the current quote's PO number are each classed by their
                // first character against the configured set.
                bool isPreviousOrderNumberWarranty = m_oAppObject.AppConfig.FirstCharacterOfWarrantyPONumberToCheck.Contains(txtPreviousOrderNumber.Text[0]);
                bool isCurrentOrderNumberWarranty = m_oAppObject.AppConfig.FirstCharacterOfWarrantyPONumberToCheck.Contains(m_oQuote.PONumber[0]);
                // XOR is true when exactly one of the two is a warranty order. For example, if 'W'
                // is in the set, "W12345678" against a PO starting with '1' gives true ^ false, so
                // it is rejected; two numbers that both start with 'W' pass.
                if (isPreviousOrderNumberWarranty ^ isCurrentOrderNumberWarranty)
                {
                    MessageBox.Show(QuoteManagementResources.Strings.OrdersMayNotBeMixedMessage, QuoteManagementResources.Strings.ReorderFlagDetailsTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    txtPreviousOrderNumber.Focus();
                    txtPreviousOrderNumber.SelectAll();
                    e.Cancel = true;
                    return;
                }
            }

            // Runs only after the value passes, so the serial number panel follows the accepted
            // order number.
            UpdateVisibleFields();
        }

        private void SetFormReadOnly(bool readOnly)
        {
            dgvLineItems.Enabled = !readOnly;
            txtPreviousOrderNumber.Enabled = !readOnly;
            txtSerialNumber.Enabled = !readOnly;
            txtDescription.Enabled = !readOnly;
            txtAdditionalComments.Enabled = !readOnly;
            gbxRequesterInfo.Enabled = !readOnly;
            btnAccept.Enabled = !readOnly;
            btnSearchQuotes.Enabled = !readOnly;
        }

        /// <summary>
        /// Passing true means manual entry. For example, with m_bReadOnly false and enable true,
        /// the grid is editable and shows an add row. With m_bReadOnly true, it stays read-only
        /// with no add row whatever enable is.
        /// </summary>
        private void EnableManualReorderLines(bool enable)
        {
            dgvLineItems.ReadOnly = (m_bReadOnly || !enable);
            dgvLineItems.AllowUserToAddRows = (!m_bReadOnly & enable);
            this.m_bInvoicedLinesLoaded = !enable;
        }

        private void UpdateVisibleFields()
        {
            // The check is case-insensitive through ToUpper. Any other value, including an empty
            // one, hides the serial number panel.
            this.pnlSerialNumber.Visible = this.txtPreviousOrderNumber.Text.ToUpper() == "NAREPLPART" || this.txtPreviousOrderNumber.Text.ToUpper() == "NALABOR";
        }

        /// <summary>
        /// Fills the form from the saved details if any exist, or else from the quote's warranty
        /// data and the current user. It then looks up the order and restores which lines are
        /// selected.
        /// </summary>
        private void LoadReorderDetails()
        {
            m_bLoading = true;
            CommonLibrary.Quotation.LineItemMasterReorderLineList oLineItems = null;

            // No details are saved yet, so the form is prefilled from the quote's warranty data.
            if (m_oLineItemMaster.ReorderDetails == null)
            {
                // Check for a previous sales/warranty order number...
                if (!(string.IsNullOrEmpty(m_oQuote.WarrantyInfo.OriginalOrderID)))
                {
                    // Warranty line items become candidate reorder lines. They have no line item
                    // master ID.
                    this.txtPreviousOrderNumber.Text = m_oQuote.WarrantyInfo.OriginalOrderID;
                    oLineItems = new CommonLibrary.Quotation.LineItemMasterReorderLineList();
                    foreach (CommonLibrary.Quotation.QuoteWarrantyLineItem oItem in m_oQuote.WarrantyInfo.LineItems)
                    {
                        oLineItems.Add(new CommonLibrary.Quotation.LineItemMasterReorderLine()
                        {
                            PreviousMajorLineNumber = oItem.LineNumber,
                            PreviousMinorLineNumber = oItem.ItemNumber,
                            PreviousLineDescription = oItem.Description
                        });
                    }
                }

                // Load in defaults for the requester fields.
                txtContactPerson.Text = m_oAppObject.User.UserFullName;
                txtOfficePhone.Text = m_oAppObject.User.UserPhone;
                txtCellPhone.Text = m_oAppObject.User.CellPhoneNumber;
                txtEmail.Text = m_oAppObject.User.Email;
            }
            else
            {
                this.txtPreviousOrderNumber.Text = m_oLineItemMaster.ReorderDetails.PreviousOrderNumber;
                this.txtSerialNumber.Text = m_oLineItemMaster.ReorderDetails.SerialNumber;
                this.txtDescription.Text = m_oLineItemMaster.ReorderDetails.DefectDescription;
                this.txtAdditionalComments.Text = m_oLineItemMaster.ReorderDetails.AdditionalComments;
                this.txtContactPerson.Text = m_oLineItemMaster.ReorderDetails.ContactPerson;
                this.txtOfficePhone.Text = m_oLineItemMaster.ReorderDetails.OfficePhone;
                this.txtCellPhone.Text = m_oLineItemMaster.ReorderDetails.CellPhone;
                this.txtEmail.Text = m_oLineItemMaster.ReorderDetails.Email;
                
                // Uses the saved list itself, so the loop below only reads it.
                oLineItems = m_oLineItemMaster.ReorderDetails.ReorderLines;
            }

            // Attempt to lookup the previous order...
            if (!(string.IsNullOrEmpty(this.txtPreviousOrderNumber.Text)) && FindInvoicedQuoteLines(this.txtPreviousOrderNumber.Text))
            {
                EnableManualReorderLines(false);
            }
            else
            {
                EnableManualReorderLines(true);
            }

            // Set the selected lines...
            this.dgvLineItems.ClearSelection();

            if (oLineItems != null)
            {
                foreach (CommonLibrary.Quotation.LineItemMasterReorderLine oItem in oLineItems)
                {
                    // Invoiced mode: every row whose Tag matches both the major and the minor
                    // number is selected. Saved lines with no matching row are not shown.
                    if (m_bInvoicedLinesLoaded == true)
                    {
                        foreach (DataGridViewRow oRow in dgvLineItems.Rows)
                        {
                            if (oRow.Tag != null &&
                                ((CommonLibrary.Quotation.LineItemMasterReorderLine)oRow.Tag).PreviousMajorLineNumber == oItem.PreviousMajorLineNumber &&
                                ((CommonLibrary.Quotation.LineItemMasterReorderLine)oRow.Tag).PreviousMinorLineNumber == oItem.PreviousMinorLineNumber)
                            {
                                oRow.Selected = true;
                            }
                        }
                    }
                    else
                    {
                        // Add the line to the grid..
                        int nIndex;
                        // Manual mode: saved lines are added as editable rows, with the saved line
                        // as the Tag.
                        nIndex = this.dgvLineItems.Rows.Add(oItem.PreviousMajorLineNumber, oItem.PreviousMinorLineNumber, oItem.PreviousLineDescription);
                        this.dgvLineItems.Rows[nIndex].Tag = oItem;
                    }
                }
            }

            // Perform a lookup for lines that were included in previous re-orders.
            if (m_bInvoicedLinesLoaded == true)
            {
                // Called directly because m_bLoading suppresses the SelectionChanged handler
                // during this load.
                LoadOtherPreviousLineItems();
            }

            UpdateVisibleFields();
            m_bLoading = false;
        }

        /// <summary>
        /// Collects the distinct, non-empty previous line item master IDs of the selected rows. It
        /// asks the data layer for other reorder lines that point at them and fills the read-only
        /// second grid. Two selected rows with the same ID send that ID only once.
        /// </summary>
        private void LoadOtherPreviousLineItems()
        {
            List<Guid> aSelectedLimIds = new List<Guid>();
            CommonLibrary.Quotation.LineItemMasterReorderLineList colOtherLines = new CommonLibrary.Quotation.LineItemMasterReorderLineList();

            foreach (DataGridViewRow oRow in dgvLineItems.SelectedRows)
            {
                CommonLibrary.Quotation.LineItemMasterReorderLine oReorderLine = (CommonLibrary.Quotation.LineItemMasterReorderLine)oRow.Tag;
                Guid oLimId = oReorderLine.PreviousLineItemMasterID;

                if (oLimId != Guid.Empty && aSelectedLimIds.Contains(oLimId) == false)
                {
                    aSelectedLimIds.Add(oLimId);
                }
            }


            // The SQL path returns the list, while the remote path fills it through an out
            // parameter; both feed colOtherLines.
            if (m_oAppObject.User.Manufacturer)
            {
                colOtherLines = m_oAppObject.RemoteDataAccessSQL.GetAllOtherReorderLinesForLineItemMaster(aSelectedLimIds);
            }
            else
            {
                m_oAppObject.RemoteDataAccess.GetAllOtherReorderLinesForLineItemMaster(aSelectedLimIds, out colOtherLines);
            }

            // The rows are refilled as order number, major line and minor line, matching the
            // column order of the second grid.
            dgvOtherPreviousLines.Rows.Clear();
            foreach (CommonLibrary.Quotation.LineItemMasterReorderLine oItem in colOtherLines)
            {
                int nRowIndex;
                nRowIndex = dgvOtherPreviousLines.Rows.Add(oItem.PreviousOrderNumber, oItem.PreviousMajorLineNumber, oItem.PreviousMinorLineNumber);
                dgvOtherPreviousLines.Rows[nRowIndex].Tag = oItem;
            }

            // Nothing is preselected, because the grid only displays information.
            dgvOtherPreviousLines.ClearSelection();
        }


        /// <summary>
        /// Load the posted sales and warranty line items for the specified previous order number.
        /// </summary>
        private bool FindInvoicedQuoteLines(string prevOrderNumber)
        {
            // Returns true when the previous order maps to a quote, and in that case appends its
            // lines to dgvLineItems.
            bool bFound = false;
            Cursor cOriginal = Cursor.Current;
            try
            {
                string strMultipleOrderNumbers = string.Empty;
                Guid quoteID = Guid.Empty;

                // The original cursor is restored in the finally block, even if a data-access call
                // throws.
                Cursor.Current = Cursors.WaitCursor;
                if (m_oAppObject.User.Manufacturer)
                {
                    bFound = m_oAppObject.RemoteDataAccessSQL.FindQuoteForWarrantyInfo(prevOrderNumber, out quoteID, out strMultipleOrderNumbers);
                }
                else
                {
                    m_oAppObject.RemoteDataAccess.FindQuoteForWarrantyInfo(prevOrderNumber, out quoteID, out strMultipleOrderNumbers);
                    // On this path, finding the order means a non-empty quote ID was returned.
                    bFound = (quoteID != Guid.Empty);
                }

                if (bFound)
                {
                    // Rows are appended, so callers clear or start with an empty grid first.
                    LoadLineItems(quoteID);
                }
            }
            finally
            {
                Cursor.Current = cOriginal;
            }

            return bFound;
        }

        /// <summary>
        /// Adds one grid row per invoiced line: LIMLineNumber becomes the major number and
        /// LineNumber the minor number. The ID in each row's Tag is what the other-reorders lookup
        /// and Accept use. If the list is null, no rows are added, but the caller still reports the
        /// order as found.
        /// </summary>
        private void LoadLineItems(Guid quoteID)
        {
            CommonLibrary.Quotation.QuoteWarrantyLineItemInfoList lineItems;
            if (m_oAppObject.User.Manufacturer)
            {
                lineItems = m_oAppObject.RemoteDataAccessSQL.GetAllLinesForWarrantyInfo(quoteID);
            }
            else
            {
                m_oAppObject.RemoteDataAccess.GetAllLinesForWarrantyInfo(quoteID, out lineItems);
            }

            if (lineItems != null)
            {
                // Add the line items..
                CommonLibrary.Quotation.LineItemMasterReorderLine oLine;

                foreach (CommonLibrary.Quotation.QuoteWarrantyLineItemInfo oLineItem in lineItems)
                {
                    oLine = new CommonLibrary.Quotation.LineItemMasterReorderLine();
                    oLine.PreviousLineItemMasterID = oLineItem.LineItemMasterID;
                    oLine.PreviousMajorLineNumber = oLineItem.LIMLineNumber;
                    oLine.PreviousMinorLineNumber = oLineItem.LineNumber;
                    oLine.PreviousLineDescription = oLineItem.Description;

                    int nRowIndex;
                    nRowIndex = this.dgvLineItems.Rows.Add(oLine.PreviousMajorLineNumber, oLine.PreviousMinorLineNumber, oLine.PreviousLineDescription);
                    dgvLineItems.Rows[nRowIndex].Tag = oLine;
                }

                // Adding rows can select one; clearing makes the user pick lines explicitly.
                dgvLineItems.ClearSelection();
            }
        }

        /// <summary>
        /// Trimmed text that is empty counts as missing. Serial number, additional comments and
        /// cell phone are optional. Messages appear in the order of the checks.
        /// </summary>
        private List<string> ValidateData()
        {
            List<string> aError = new List<string>();

            if (string.IsNullOrEmpty(this.txtPreviousOrderNumber.Text.Trim()))
            {
                aError.Add(QuoteManagementResources.Strings.PrevOrderNumField);
            }

            if (string.IsNullOrEmpty(this.txtDescription.Text.Trim()))
            {
                aError.Add(QuoteManagementResources.Strings.DefectDescriptionField);
            }

            if (string.IsNullOrEmpty(this.txtContactPerson.Text.Trim()))
            {
                aError.Add(QuoteManagementResources.Strings.RequesterContactField);
            }

            if (string.IsNullOrEmpty(txtOfficePhone.Text.Trim()))
            {
                aError.Add(QuoteManagementResources.Strings.RequesterOfficePhoneField);
            }

            if (string.IsNullOrEmpty(txtEmail.Text.Trim()))
            {
                aError.Add(QuoteManagementResources.Strings.RequesterEmailField);
            }

            // The || short-circuits, so the cell check runs only when at least one row is
            // selected.
            if (this.dgvLineItems.SelectedRows.Count == 0 || !(ValidReorderLinesSelected()))
            {
                aError.Add(QuoteManagementResources.Strings.ReorderFlagPreviousLinesField);
            }

            return aError;
        }

        /// <summary>
        /// Makes sure that only valid lines are selected...
        /// </summary>
        private bool ValidReorderLinesSelected()
        {
            // Any selected row with a null cell, such as a half-typed manual row, makes the whole
            // selection invalid.
            bool bIsValid = true;

            foreach (DataGridViewRow oRow in dgvLineItems.SelectedRows)
            {
                if (oRow.Cells[0].Value == null ||
                    oRow.Cells[1].Value == null ||
                    oRow.Cells[2].Value == null)
                {
                    bIsValid = false;
                    break;
                }
            }

            return bIsValid;
        }

        protected override void ScaleControl(System.Drawing.SizeF factor, BoundsSpecified specified)
        {
            base.ScaleControl(factor, specified);
            // The helper also scales the controls that the base scaling misses.
            CommonLibrary.UIHelper.ScaleRemainingControls(this, factor);
            //If it is scaling bigger than the orginal, then maximize it
            if (factor.Height > 2 && factor.Width > 2)
            {
                this.AutoScroll = true;
                this.MaximizeBox = true;
                this.FormBorderStyle = FormBorderStyle.FixedDialog;
                this.WindowState = FormWindowState.Maximized;
            }
        }

    }
}
