// ShipmentSummary, used by AddEditShipmentControl's Summary tab: the shipment's totals against its trailer, and a button
// that asks for the shipment's exception report.
using System;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    /// <summary>
    /// A user control that shows a shipment's totals as lines of text in a label, with a report
    /// button docked beneath it. The host subscribes to PrintExceptionReport, calls Initialize
    /// once, and then calls RefreshControl whenever the shipment changes.
    /// </summary>
    public class ShipmentSummary : UserControl
    {
        /// <summary>
        /// Raised with no arguments when the button is clicked. No shipment is passed, so the
        /// subscriber has to know which shipment is shown.
        /// </summary>
        public event ShippingEventHandler PrintExceptionReport;

        private readonly Label lblSummary = new Label();
        private readonly Button btnExceptionReport = new Button();

        public ShipmentSummary()
        {
            lblSummary.Dock = DockStyle.Fill;
            btnExceptionReport.Text = "Print Exception Report";
            btnExceptionReport.Dock = DockStyle.Bottom;
            // The null check means that a click with no subscriber does nothing.
            btnExceptionReport.Click += delegate
            {
                if (PrintExceptionReport != null)
                    PrintExceptionReport();
            };
            // The Fill label is added before the Bottom button. WinForms docks the control added
            // later first, so the button takes the bottom edge and the label fills the rest.
            this.Controls.Add(lblSummary);
            this.Controls.Add(btnExceptionReport);
        }

        /// <summary>A new shipment has nothing to report yet, so the report is offered only when editing.</summary>
        public void Initialize(Shipment shipment, bool isEdit)
        {
            btnExceptionReport.Enabled = isEdit;
            RefreshControl(shipment);
        }

        public void RefreshControl(Shipment shipment)
        {
            // A null shipment clears the label, so the host can refresh while nothing is selected.
            if (shipment == null)
            {
                lblSummary.Text = string.Empty;
                return;
            }
            // A null work order group list counts as 0; the other values are joined in as they
            // are. For example, a trailer capacity of 20 with 12 used reads "Capacity used: 12 of
            // 20".
            lblSummary.Text = "Shipment: " + shipment.ShipmentNumber + " - " + shipment.Name + Environment.NewLine
                + "Status: " + shipment.Status + Environment.NewLine
                + "Ship date: " + shipment.ShipDate.ToShortDateString() + Environment.NewLine
                + "Work order groups: " + (shipment.WorkOrderGroups == null ? 0 : shipment.WorkOrderGroups.Count) + Environment.NewLine
                + "Work orders: " + shipment.TotalWOCount + Environment.NewLine
                + "Weight: " + shipment.TotalWOWeight + " (" + shipment.WeightType + ")" + Environment.NewLine
                + "Capacity used: " + shipment.TotalWOCapacity + " of " + shipment.ActualTrailerCapacity;
        }
    }
}
