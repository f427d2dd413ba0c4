/*
 * Shows one shipment in a user control: header labels for its number, name, method, zone, status
 * and dates, and a grid with one row per distinct sales order number. Initialize must supply the
 * data access object before GetDetails or GetQuoteID run, since both use it to look up the sales
 * order behind the selected row. DisplayShipment stores the shipment and fills both parts.
 * Clicking the details button or double-clicking a cell raises DrillDown with that sales order's
 * quote ID.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;
using System.Collections.Generic;
using System.Drawing;

namespace ZALDETIA.TrackingShared
{
    public partial class TrackingDisplayShipmentControl : UserControl
    {
        #region Member Variables
        /// <summary>
        /// Last shipment passed to DisplayShipment, stored even when null; the display helpers read
        /// it rather than taking a parameter.
        /// </summary>
        private Shipment m_oShipment;
        /// <summary>
        /// Set only by Initialize and null until then.
        /// </summary>
        private TrackingDataAccess m_oDataAccess;
        #endregion

        #region Constructors and Initialization...
        /// <summary>
        /// Call before any drill-down, because GetDetails and GetQuoteID use the stored data
        /// access.
        /// </summary>
        public void Initialize(TrackingDataAccess tda, Color alternateRowColor)
        {
            this.m_oDataAccess = tda;

            //Set Alternate Row Color
            this.dgvSalesOrders.AlternatingRowsDefaultCellStyle.BackColor = alternateRowColor;
        }

        public TrackingDisplayShipmentControl()
        {
            InitializeComponent();

            using (Graphics g = this.CreateGraphics())
            {
                // Scales the 23-pixel header height to the screen DPI. At 144 DPI, 23 * 144 / 96 =
                // 34.5, which Convert.ToInt32 rounds to even, giving 34.
                this.dgvSalesOrders.ColumnHeadersHeight = Convert.ToInt32(23 * g.DpiX / 96);
            }
        }

        #endregion

        #region Display Methods

        public void DisplayShipment(Shipment shipment)
        {
            m_oShipment = shipment;
            // A null shipment leaves the labels and grid showing whatever was displayed before.
            if (this.m_oShipment != null)
            {
                DisplayShipmentInfo();
                DisplaySalesOrders();
            }
        }

        private void DisplayShipmentInfo()
        {
            this.lblShipNumValue.Text = m_oShipment.ShipmentNumber.ToString();

            this.lblShipNameValue.Text = m_oShipment.Name;

            this.lblShipMethodValue.Text = m_oShipment.ShippingMethod;

            this.lblShipZoneValue.Text = m_oShipment.ShippingZone;

            this.lblStatusValue.Text = m_oShipment.Status.ToString();

            // DateTime.MinValue marks a missing date, which is shown as NOT FOUND.
            if (m_oShipment.LoadDate != DateTime.MinValue)
            {
                this.lblLoadDateValue.Text = m_oShipment.LoadDate.ToShortDateString();
            }
            else { this.lblLoadDateValue.Text = "NOT FOUND"; }

            if (m_oShipment.ShipDate != DateTime.MinValue)
            {
                this.lblActualShipDateValue.Text = m_oShipment.ShipDate.ToShortDateString();
            }
            else { this.lblActualShipDateValue.Text = "NOT FOUND"; }
        }

        private void DisplaySalesOrders()
        {
            this.dgvSalesOrders.Rows.Clear();
            // Index i in this list matches grid row i, because the grid is cleared first and rows
            // and numbers are added together. This lets IndexOf locate a row by its sales order
            // number.
            List<string> lSONums = new List<string>();
            int iRow = 0;
            for (int i = 0; i < m_oShipment.WorkOrderGroups.Count; i++)
            {
                WorkOrderGroup currentWorkOrderGroup = m_oShipment.WorkOrderGroups[i];
                if (!lSONums.Contains(currentWorkOrderGroup.SalesOrderNumber))
                {
                    this.dgvSalesOrders.Rows.Add();
                    dgvSalesOrders.Rows[iRow].Cells["chSONum"].Value = currentWorkOrderGroup.SalesOrderNumber;
                    dgvSalesOrders.Rows[iRow].Cells["chQtyLoaded"].Value = currentWorkOrderGroup.QuantityLoaded.ToString();

                    dgvSalesOrders.Rows[iRow].Cells["chQty"].Value = currentWorkOrderGroup.Quantity.ToString();

                    dgvSalesOrders.Rows[iRow].Cells["chWindowCount"].Value = currentWorkOrderGroup.TotalWindowCount.ToString();

                    dgvSalesOrders.Rows[iRow].Cells["chShippingName"].Value = currentWorkOrderGroup.ShippingName;

                    dgvSalesOrders.Rows[iRow].Cells["chShippingAddress1"].Value = currentWorkOrderGroup.ShipAddress1;

                    dgvSalesOrders.Rows[iRow].Cells["chShippingAddress2"].Value = currentWorkOrderGroup.ShipAddress2;

                    dgvSalesOrders.Rows[iRow].Cells["chShippingAddress3"].Value = currentWorkOrderGroup.ShipAddress3;

                    dgvSalesOrders.Rows[iRow].Cells["chShippingCity"].Value = currentWorkOrderGroup.ShippingCity;

                    dgvSalesOrders.Rows[iRow].Cells["chShippingState"].Value = currentWorkOrderGroup.ShippingState;

                    // The tag holds the first group seen for this sales order number. Later groups
                    // only add to the totals, so GetDetails reads the number from this first
                    // group.
                    dgvSalesOrders.Rows[iRow].Tag = currentWorkOrderGroup;

                    lSONums.Add(currentWorkOrderGroup.SalesOrderNumber); iRow++;
                }
                else
                {
                    // Totals are read back from the cell strings and added to. For example, groups
                    // for one order with (loaded 2, qty 5, windows 3) and (1, 4, 2) produce a
                    // single row showing 3, 9 and 5.
                    int iRowToUpdate = lSONums.IndexOf(currentWorkOrderGroup.SalesOrderNumber);
                    double dblQtyLoaded = Convert.ToDouble(dgvSalesOrders.Rows[iRowToUpdate].Cells["chQtyLoaded"].Value);

                    double dblQty = Convert.ToDouble(dgvSalesOrders.Rows[iRowToUpdate].Cells["chQty"].Value);

                    int iWinCount = Convert.ToInt32(dgvSalesOrders.Rows[iRowToUpdate].Cells["chWindowCount"].Value);

                    dgvSalesOrders.Rows[iRowToUpdate].Cells["chQtyLoaded"].Value = (dblQtyLoaded + currentWorkOrderGroup.QuantityLoaded).ToString();

                    dgvSalesOrders.Rows[iRowToUpdate].Cells["chQty"].Value = (dblQty + currentWorkOrderGroup.Quantity).ToString();

                    dgvSalesOrders.Rows[iRowToUpdate].Cells["chWindowCount"].Value = (iWinCount + currentWorkOrderGroup.TotalWindowCount).ToString();
                }
            }
        }
        /// <summary>
        /// Uses only the first selected row and does nothing when no row is selected. DrillDown is
        /// raised only when a handler is attached.
        /// </summary>
        private void GetDetails()
        {
            if (this.dgvSalesOrders.SelectedRows.Count > 0)
            {
                WorkOrderGroup worGrp = (WorkOrderGroup)dgvSalesOrders.SelectedRows[0].Tag;

                SalesOrder so = m_oDataAccess.GetSalesOrderNumBased(worGrp.SalesOrderNumber);

                if (DrillDown != null) { DrillDown(DisplayOptions.SalesOrder, Convert.ToString(so.QuoteID)); };
            }
        }
        #endregion

        #region Helper Methods...
        /// <summary>
        /// Use this method when using this
        /// CustomControl from outside this 
        /// assembly
        /// </summary>
        public System.Guid GetQuoteID()
        {
            // Needs a selected row and a prior Initialize call. This method does not check for
            // either.
            WorkOrderGroup worGrp = (WorkOrderGroup)dgvSalesOrders.SelectedRows[0].Tag;
            SalesOrder so = m_oDataAccess.GetSalesOrderNumBased(worGrp.SalesOrderNumber);
            return so.QuoteID;
        }
        #endregion

        #region Event Handlers

        private void toolStripButtonDetails_Click(object sender, System.EventArgs e)
        {
            GetDetails();
        }

        /// <summary>
        /// Acts on the selected row, not on the clicked cell in e.
        /// </summary>
        private void dgvSalesOrders_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            GetDetails();
        }

        #endregion

        #region Event Declarations

        /// <summary>
        /// Raised with DisplayOptions.SalesOrder and the quote ID converted to a string.
        /// </summary>
        public event DrillUpDownEvent DrillDown;
        #endregion
    }
}
