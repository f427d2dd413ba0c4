/*
 * Lists the purchase orders linked to a quote in a read-only grid and lets the user open one
 * through a host event. The control never fetches data itself. LoadPurchaseOrders raises
 * LoadPurchaseOrdersForQuote with the quote number and an empty list for the host to fill. It then
 * collapses consecutive entries that share a PO number into one row and fills the grid, keeping
 * each entry in its row's Tag. Edit, double-click and Print/Fax read that Tag and raise
 * DisplayPurchaseOrder. EnableButtons ties button state to the selection, the user's rights and
 * whether a quote number is set.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Purchasing;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CenterpointUI
{
    public partial class QuotePurchasingControl : UserControl
    {
        /// <summary>
        /// Quote number from the last Initialize. When null or empty, Refresh is disabled and the
        /// load event isn't raised.
        /// </summary>
        private string m_sQuoteNumber;
        /// <summary>
        /// Computed in Initialize; these flags only take effect while a row is selected.
        /// </summary>
        private bool m_bEnableEdit;
        private bool m_bEnablePrintFax;

        /// <summary>
        /// Raised with the selected row's entry: false from edit and double-click, true from
        /// Print/Fax.
        /// </summary>
        public event Action<POLimitedInfo, bool> DisplayPurchaseOrder;
        /// <summary>
        /// The handler is expected to add the quote's entries to the passed list. Entries sharing a
        /// PO number should arrive next to each other, because only consecutive duplicates are
        /// merged.
        /// </summary>
        public event Action<string, POLimitedInfoList> LoadPurchaseOrdersForQuote;

        public QuotePurchasingControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Must be called before use and again whenever the shown quote changes. AppObject and its
        /// User are read without a null check.
        /// </summary>
        public void Initialize(clsQuotation Quote, clsApplicationObject AppObject)
        {           
            // The previous quote number, kept to detect whether the quote actually changed.
            string actualQuote = m_sQuoteNumber;

            m_sQuoteNumber = (Quote != null ? Quote.QuoteNumber : null);  
            // Both buttons require the user's Manufacturer flag on top of the named security
            // right.
            m_bEnableEdit = AppObject.User.ValidateSecurity("TPPurchaseOrderEdit") && AppObject.User.Manufacturer;
            m_bEnablePrintFax = AppObject.User.ValidateSecurity("TPPurchaseOrderPrint") && AppObject.User.Manufacturer;

            // Reloads when the quote changed or when there is no quote number; with none, the list
            // stays empty and the grid is cleared. Calling again with the same quote keeps the
            // existing rows and only refreshes the permission flags.
            if (String.IsNullOrEmpty(m_sQuoteNumber) || actualQuote != m_sQuoteNumber)
            {
                LoadPurchaseOrders();
            }

            EnableButtons();
        }

        private void LoadPurchaseOrders()
        {
            // The cursor in force before loading is restored in finally, even if the handler or
            // the grid filling throws.
            Cursor currentCursor = Cursor.Current;

            try
            {
                Cursor.Current = Cursors.WaitCursor;

                POLimitedInfoList oPOLimitedInfoList = new POLimitedInfoList();

                // Without a quote number or a subscriber the list stays empty, and the else branch
                // clears the grid.
                if (!String.IsNullOrEmpty(m_sQuoteNumber) && LoadPurchaseOrdersForQuote != null)
                {
                    LoadPurchaseOrdersForQuote(m_sQuoteNumber, oPOLimitedInfoList);
                }

                if (oPOLimitedInfoList != null && oPOLimitedInfoList.Count > 0)
                {
                    string poNumber = string.Empty;
                    string soNumber = string.Empty;
                    string actualSoNumber = string.Empty;
                    POLimitedInfo actualPO = null;

                    // Entries merged into an earlier one are collected here and removed after the
                    // loop, so the list isn't changed while it is being enumerated.
                    List<POLimitedInfo> polistToRemove = new List<POLimitedInfo>();
                    
                    // Example: (PO1, SO-A), (PO1, SO-B), (PO1, SO-B), (PO2, SO-C) leaves PO1 with
                    // SONumber "SO-A; SO-B" and PO2 with "SO-C", and the two later PO1 entries are
                    // removed. A repeated SO number is skipped only when it equals the one just
                    // before it.
                    foreach (POLimitedInfo poLimitedInfo in oPOLimitedInfoList)
                    {
                        if (poNumber == poLimitedInfo.PONumber)
                        {
                            if (poLimitedInfo.SONumber != string.Empty && poLimitedInfo.SONumber != soNumber)
                            {
                                soNumber = poLimitedInfo.SONumber;
                                actualSoNumber = actualSoNumber + "; " + soNumber;
                            }
                            polistToRemove.Add(poLimitedInfo);                            
                        }
                        else
                        {
                            // A new PO number starts a group, so the previous group's joined SO
                            // numbers are written back to that group's first entry.
                            if (actualPO != null && !String.IsNullOrEmpty(actualSoNumber))
                            {
                                actualPO.SONumber = actualSoNumber;
                            }

                            poNumber = poLimitedInfo.PONumber;
                            soNumber = poLimitedInfo.SONumber;
                            actualSoNumber = poLimitedInfo.SONumber;
                            actualPO = poLimitedInfo;
                        }
                    }

                    // The loop flushes a group only when the next one starts, so the last group is
                    // written here.
                    if (actualSoNumber.Length > 0)
                    {
                        actualPO.SONumber = actualSoNumber;
                    }

                    foreach (POLimitedInfo poLimitedInfo in polistToRemove)
                    {
                        oPOLimitedInfoList.Remove(poLimitedInfo);
                    }

                    // Rows are rebuilt from scratch on every load; index always points at the row
                    // just added.
                    dgvPurchaseOrders.Rows.Clear();

                    int index = 0;
                    foreach (POLimitedInfo poLimitedInfo in oPOLimitedInfoList)
                    {
                        dgvPurchaseOrders.Rows.Add();

                        // Cells are looked up by the designer column names, so the order of
                        // columns in the grid does not matter here.
                        dgvPurchaseOrders.Rows[index].Cells[chPONumber.Name].Value = poLimitedInfo.PONumber;
                        dgvPurchaseOrders.Rows[index].Cells[chVendor.Name].Value = poLimitedInfo.Vendor;
                        dgvPurchaseOrders.Rows[index].Cells[chVendorInvoiceNumber.Name].Value = poLimitedInfo.VendorInvoiceNumber;
                        dgvPurchaseOrders.Rows[index].Cells[chBranch.Name].Value = poLimitedInfo.Branch;
                        dgvPurchaseOrders.Rows[index].Cells[chShippingMethod.Name].Value = poLimitedInfo.ShippingMethod;

                        // DateTime.MinValue marks a missing date and shows as a blank cell;
                        // PurchaseDate below follows the same rule.
                        if (poLimitedInfo.ExpectedDate != DateTime.MinValue)
                        {
                            dgvPurchaseOrders.Rows[index].Cells[chExpectedDate.Name].Value = poLimitedInfo.ExpectedDate.ToShortDateString();
                        }
                        else
                        {
                            dgvPurchaseOrders.Rows[index].Cells[chExpectedDate.Name].Value = string.Empty;
                        }                        

                        // A null shipping cost shows as blank rather than zero.
                        if (!poLimitedInfo.ShippingCostIsNull)
                        {
                            dgvPurchaseOrders.Rows[index].Cells[chShippingCost.Name].Value = poLimitedInfo.ShippingCost;
                        }
                        else
                        {
                            dgvPurchaseOrders.Rows[index].Cells[chShippingCost.Name].Value = string.Empty;
                        }

                        dgvPurchaseOrders.Rows[index].Cells[chFreeOnBoard.Name].Value = poLimitedInfo.FOBName;

                        // Closed is written as a fixed string; every other status uses the enum
                        // name.
                        if (poLimitedInfo.Status != PurchaseOrderStatus.Closed)
                        {
                            dgvPurchaseOrders.Rows[index].Cells[chStatus.Name].Value = poLimitedInfo.Status.ToString();
                        }
                        else
                        {
                            dgvPurchaseOrders.Rows[index].Cells[chStatus.Name].Value = "Closed";
                        }

                        if (poLimitedInfo.PurchaseDate != DateTime.MinValue)
                        {
                            dgvPurchaseOrders.Rows[index].Cells[chPurchaseDate.Name].Value = poLimitedInfo.PurchaseDate.ToShortDateString();
                        }
                        else
                        {
                            dgvPurchaseOrders.Rows[index].Cells[chPurchaseDate.Name].Value = string.Empty;
                        }

                        // The type column comes only from IsStock: Stock when true, Special
                        // otherwise.
                        if (poLimitedInfo.IsStock)
                        {
                            dgvPurchaseOrders.Rows[index].Cells[chType.Name].Value = PurchaseOrderType.Stock.ToString();
                        }
                        else
                        {
                            dgvPurchaseOrders.Rows[index].Cells[chType.Name].Value = PurchaseOrderType.Special.ToString();
                        }

                        dgvPurchaseOrders.Rows[index].Cells[chLineComment.Name].Value = poLimitedInfo.ViewComment;
                        dgvPurchaseOrders.Rows[index].Cells[chComment.Name].Value = poLimitedInfo.POComment;

                        // When IsSent is null, the Sent cell is left empty.
                        if (poLimitedInfo.IsSent != null)
                        {
                            dgvPurchaseOrders.Rows[index].Cells[chSent.Name].Value = Convert.ToBoolean(poLimitedInfo.IsSent) ? "Yes" : "No";
                        }

                        // The Tag keeps the whole entry so edit and Print/Fax can pass it on
                        // without reading the cells back.
                        dgvPurchaseOrders.Rows[index].Tag = poLimitedInfo;

                        index++;
                    }

                    dgvPurchaseOrders.Refresh();
                }
                else
                {
                    dgvPurchaseOrders.Rows.Clear();
                }
            }
            finally
            {
                Cursor.Current = currentCursor;
            }

            EnableButtons();
        }

        /// <summary>
        /// Uses the first selected row; MultiSelect is off in the designer, so at most one row can
        /// be selected. The cursor is set back to Default afterwards rather than to its earlier
        /// value.
        /// </summary>
        private void EditPurchaseOrder()
        {
            if (dgvPurchaseOrders.SelectedRows != null && dgvPurchaseOrders.SelectedRows.Count > 0)
            {
                this.Cursor = Cursors.WaitCursor;

                POLimitedInfo poLimitedInfo = (POLimitedInfo)dgvPurchaseOrders.SelectedRows[0].Tag;

                if (DisplayPurchaseOrder != null)
                {
                    DisplayPurchaseOrder(poLimitedInfo, false);
                }

                this.Cursor = Cursors.Default;
            }
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            EditPurchaseOrder();
        }

        /// <summary>
        /// Same steps as EditPurchaseOrder, but passes true as the second event argument.
        /// </summary>
        private void btnPrintFax_Click(object sender, EventArgs e)
        {
            if (dgvPurchaseOrders.SelectedRows != null && dgvPurchaseOrders.SelectedRows.Count > 0)
            {
                this.Cursor = Cursors.WaitCursor;

                POLimitedInfo poLimitedInfo = (POLimitedInfo)dgvPurchaseOrders.SelectedRows[0].Tag;

                if (DisplayPurchaseOrder != null)
                {
                    DisplayPurchaseOrder(poLimitedInfo, true);
                }

                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Checking btnEdit.Enabled applies the same selection and permission rules to a
        /// double-click as to the Edit button.
        /// </summary>
        private void dgvPurchaseOrders_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (btnEdit.Enabled)
            {
                EditPurchaseOrder();
            }
        }

        private void dgvPurchaseOrders_SelectionChanged(object sender, EventArgs e)
        {
            EnableButtons();
        }

        /// <summary>
        /// Edit and Print/Fax need a selected row plus their permission flag, while Refresh needs
        /// only a quote number. This runs after Initialize, after every load and on each selection
        /// change.
        /// </summary>
        private void EnableButtons()
        {
            if (dgvPurchaseOrders.SelectedRows != null && dgvPurchaseOrders.SelectedRows.Count > 0)
            {
                btnEdit.Enabled = m_bEnableEdit;
                btnPrintFax.Enabled = m_bEnablePrintFax;
            }
            else
            {
                btnEdit.Enabled = false;
                btnPrintFax.Enabled = false;
            }

            btnRefresh.Enabled = !String.IsNullOrEmpty(m_sQuoteNumber);
        }

        /// <summary>
        /// Reloads for the quote number from the last Initialize without re-checking permissions.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            LoadPurchaseOrders();
        }
    }
}
