// MoveWorkOrders, used by AddEditShipmentControl's drop of work orders on a shipment: lists the work orders, warns of
// what the move breaks, and takes a back order reason. Yes moves them.
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class MoveWorkOrders : Form
    {
        private readonly Label lblMessage = new Label();
        private readonly ListBox lbWorkOrders = new ListBox();
        /// <summary>
        /// Holds the reason and comment that BackOrderReasonID and BackOrderComment pass on.
        /// </summary>
        private readonly BackOrderReasonControl backOrderReasonControl1 = new BackOrderReasonControl();

        public MoveWorkOrders()
        {
            this.Text = "Move Work Orders";
            this.StartPosition = FormStartPosition.CenterParent;
            this.ClientSize = new System.Drawing.Size(360, 360);
            lblMessage.Dock = DockStyle.Top;
            lblMessage.Height = 90;
            lbWorkOrders.Dock = DockStyle.Fill;
            backOrderReasonControl1.Dock = DockStyle.Bottom;
            backOrderReasonControl1.Height = 92;
            Panel panelButtons = new Panel();
            panelButtons.Dock = DockStyle.Bottom;
            panelButtons.Height = 32;
            Button btnYes = new Button();
            btnYes.Text = "Yes";
            // Yes and No each close the dialog with their own result. Nothing is moved in this
            // form; the result only carries the answer.
            btnYes.DialogResult = DialogResult.Yes;
            btnYes.SetBounds(196, 4, 75, 23);
            Button btnNo = new Button();
            btnNo.Text = "No";
            btnNo.DialogResult = DialogResult.No;
            btnNo.SetBounds(277, 4, 75, 23);
            panelButtons.Controls.AddRange(new Control[] { btnYes, btnNo });
            // Docking runs from the last-added control: the buttons go to the very bottom, the
            // reason control above them, the message to the top, and the Fill list takes what is
            // left.
            this.Controls.Add(lbWorkOrders);
            this.Controls.Add(lblMessage);
            this.Controls.Add(backOrderReasonControl1);
            this.Controls.Add(panelButtons);
            this.AcceptButton = btnYes;
            this.CancelButton = btnNo;
        }

        public void Initialize(WorkOrderList workOrders, int shipmentNumber, ShipmentStatus shipmentStatus,
            bool notSameShipZoneAndMethod, bool overCapacity, bool overAreaCapacity, string warningMessage,
            bool internalShipment, WorkOrderGroupList workOrderGroups, BaseDataAccess dataAccess)
        {
            // For example, internal shipment 12 with three groups asks "Move these work orders to
            // internal shipment 12 (" followed by the status and ", 3 groups)?". A null group list
            // counts as 0.
            Fill(workOrders, "Move these work orders to " + (internalShipment ? "internal " : "") + "shipment " + shipmentNumber
                + " (" + shipmentStatus + ", " + (workOrderGroups == null ? 0 : workOrderGroups.Count) + " groups)?",
                notSameShipZoneAndMethod, overCapacity, overAreaCapacity, warningMessage, dataAccess);
        }

        /// <summary>Moving work order groups from a shipment (fromShipmentNumber; 0 when they are on none) to another.</summary>
        public void Initialize(WorkOrderGroupList movingGroups, bool groups, int fromShipmentNumber, int shipmentNumber,
            bool notSameShipZoneAndMethod, bool overCapacity, bool overAreaCapacity, string warningMessage,
            bool internalShipment, WorkOrderGroupList workOrderGroups, BaseDataAccess dataAccess)
        {
            // The groups' work orders are flattened, in group order, into one list.
            WorkOrderList workOrders = new WorkOrderList();
            foreach (WorkOrderGroup group in movingGroups)
                workOrders.AddRange(group.WorkOrders);
            // The groups flag only picks the wording, and the count in brackets is of
            // workOrderGroups, not of movingGroups. Moving from 5 to 9 with groups true and
            // workOrderGroups holding 2 reads "Move these work order groups from shipment 5 to
            // shipment 9 (2 groups)?".
            Fill(workOrders, "Move these work " + (groups ? "order groups" : "orders") + (fromShipmentNumber > 0 ? " from shipment " + fromShipmentNumber : "")
                + " to " + (internalShipment ? "internal " : "") + "shipment " + shipmentNumber
                + " (" + (workOrderGroups == null ? 0 : workOrderGroups.Count) + " groups)?",
                notSameShipZoneAndMethod, overCapacity, overAreaCapacity, warningMessage, dataAccess);
        }

        private void Fill(WorkOrderList workOrders, string sMessage, bool notSameShipZoneAndMethod, bool overCapacity,
            bool overAreaCapacity, string warningMessage, BaseDataAccess dataAccess)
        {
            // Each warning goes on its own line after the question, in this fixed order, with the
            // caller's own message last.
            if (notSameShipZoneAndMethod)
                sMessage += Environment.NewLine + "Warning: At least one Work Order has another ship zone or ship method than the Shipment";
            if (overCapacity)
                sMessage += Environment.NewLine + "Warning: The Shipment will be over its trailer's capacity";
            if (overAreaCapacity)
                sMessage += Environment.NewLine + "Warning: The Shipment will be over its trailer's area capacity";
            if (!string.IsNullOrEmpty(warningMessage))
                sMessage += Environment.NewLine + warningMessage;
            lblMessage.Text = sMessage;

            lbWorkOrders.Items.Clear();
            // Only the numbers are listed. The list is cleared first, so a second Fill replaces
            // it.
            foreach (WorkOrder oWorkOrder in workOrders)
                lbWorkOrders.Items.Add(oWorkOrder.WorkOrderNumber);

            // Reasons are loaded from the data access on every Fill and read from its
            // BackOrderReasons table, using the BackOrderReasonID and Reason columns.
            backOrderReasonControl1.Initialize(dataAccess);
            DataSet dsReasons = dataAccess.LoadAllBackOrderReasons();
            // Without that table, SetReasons is not called and the reason list keeps what it had.
            // On a new form that list is empty, so BackOrderReasonID stays 0.
            if (dsReasons != null && dsReasons.Tables["BackOrderReasons"] != null)
            {
                List<BackOrderReason> boReasons = new List<BackOrderReason>();
                foreach (DataRow drReason in dsReasons.Tables["BackOrderReasons"].Rows)
                {
                    BackOrderReason oReason = new BackOrderReason();
                    oReason.BackOrderReasonID = Convert.ToInt32(drReason["BackOrderReasonID"]);
                    oReason.Reason = drReason["Reason"].ToString();
                    boReasons.Add(oReason);
                }
                backOrderReasonControl1.SetReasons(boReasons);
            }
        }

        /// <summary>The chosen reason's ID; 0 when none is chosen.</summary>
        public int BackOrderReasonID
        {
            get { return backOrderReasonControl1.BackOrderReasonID; }
        }

        public string BackOrderComment
        {
            // Gives an empty string rather than null when there is no comment.
            get { return backOrderReasonControl1.BackOrderComment ?? ""; }
        }
    }
}
