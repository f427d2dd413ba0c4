// TrackingDisplayWorkOrderControl (used by 026's tracking display): the work order level of order tracking, beside the
// sales order, line item and shipment displays: the work order's numbers, state and dates and its history; its line
// item link climbs up to the line item.
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.TrackingShared
{
    public class TrackingDisplayWorkOrderControl : UserControl
    {
        private readonly LinkLabel llLineItem = new LinkLabel { Dock = DockStyle.Top, AutoSize = true };
        private readonly Label lblWorkOrder = new Label { Dock = DockStyle.Top, AutoSize = true };
        private readonly HistoryListViewControl historyListViewControl1 = new HistoryListViewControl { Dock = DockStyle.Fill };
        private WorkOrder m_oWorkOrder;

        public event DrillUpDownEvent DrillUp;

        public TrackingDisplayWorkOrderControl()
        {
            Controls.Add(historyListViewControl1);
            Controls.Add(lblWorkOrder);
            Controls.Add(llLineItem);
            llLineItem.LinkClicked += (s, e) =>
            {
                if (DrillUp != null && m_oWorkOrder != null)
                    DrillUp(DisplayOptions.LineItem, m_oWorkOrder.LineItemID.ToString());
            };
        }

        public void Initialize(clsApplicationObject AppObject, TrackingDataAccess tda, bool FromMP, Color AlternateRowColor,
            int iResolutionHeight, int iResolutionWidth, string SQLConnectionString, bool DisplayCosting, bool AllowChangeStatus,
            bool ReturnsTabEnabled, bool AllowConfirmation, bool ConfirmationProcess, string CapacityCompareType, bool UseWorkCalendar,
            bool AllowBOMEditing, bool AllowReceiveReturns, bool AllowAffirmReturns, bool AllowUnAffirmReturns, bool AllowAdjustReturnsPricing,
            bool AllowTrackSchedulePaperwork, bool DealerSystem, string TerminalServerDatabaseDirectory, bool FromScheduler,
            bool ShowAssemblyDescription, bool allowBackOrder, bool allowEditWO, int ShipDateBufferDays, bool ReadOnly)
        {
            historyListViewControl1.Initialize(AlternateRowColor);
            DisplayWorkOrder(null);
        }

        /// <summary>
        /// Shows the work order (null clears the display).
        /// </summary>
        public void DisplayWorkOrder(WorkOrder workOrder)
        {
            m_oWorkOrder = workOrder;
            if (workOrder == null)
            {
                llLineItem.Text = string.Empty;
                lblWorkOrder.Text = string.Empty;
                historyListViewControl1.PopulateListView(null);
                return;
            }
            llLineItem.Text = "SO# " + workOrder.SalesOrderNumber + "  LI " + workOrder.LineItemNumber;
            lblWorkOrder.Text = "WO# " + workOrder.WorkOrderNumber + "  " + workOrder.Description + Environment.NewLine
                + workOrder.Status + (workOrder.RushOrder ? "  RUSH" : string.Empty) + "  Qty " + workOrder.Quantity
                + "  Ship " + (workOrder.PlanShipDate == DateTime.MinValue ? string.Empty : workOrder.PlanShipDate.ToShortDateString());
            historyListViewControl1.PopulateListView(workOrder.Histories);
        }

        /// <summary>Valid only while a work order is shown, as the other displays' getters.</summary>
        public Guid GetQuoteID()
        {
            return m_oWorkOrder.QuoteID;
        }

        public Guid GetLineItemID()
        {
            return m_oWorkOrder.LineItemID;
        }

        public int GetWorkOrderID()
        {
            return m_oWorkOrder.WorkOrderID;
        }
    }
}
