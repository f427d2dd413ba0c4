/*
 * Confirms a batch of work orders after their shipment ship dates change. The orders are grouped
 * by the new ship date, and each group can be checked against labor pool capacity. If any date
 * exceeds capacity, the user is asked whether to continue; answering No writes a "not confirmed"
 * history entry for each work order and changes nothing else. Otherwise it updates line-item plan
 * ship dates and completion dates for each date group, shifts each order's assembly start dates by
 * how far its ship date moved, and then confirms all of them. Most database calls share one
 * connection opened at the start. A second helper asks the user to confirm marking or unmarking a
 * rush.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Text;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;


namespace ZALDETIA.TrackingShared
{
    /// <summary>
    /// Stateless static helpers; each call passes in everything it needs, including the data access
    /// object.
    /// </summary>
    public class TrackingBusinessLogic
    {
        /// <summary>
        /// A null or empty CapacityCompareType skips the capacity check and the user prompt
        /// entirely. ShipDateBufferDays is the amount each ship date is moved back, through
        /// SafeSubtractDate, to get completion and anchor dates.
        /// </summary>
        public static void ConfirmWorkOrders(List<WorkorderConfirmationInformation> WorkOrders, TrackingDataAccess DataAccess, string CapacityCompareType, int ShipDateBufferDays)
        {
            using (SqlConnection foc_oConnection = DataAccess.GetFENMEROConn())
            {
                // Group work orders by ship date for capacity calculations
                Dictionary<DateTime, List<WorkorderConfirmationInformation>> foc_dictWorkOrdersByShipDate
                    = new Dictionary<DateTime, List<WorkorderConfirmationInformation>>();

                foreach (WorkorderConfirmationInformation foc_Object in WorkOrders)
                {
                    // Groups are keyed by the exact DateTime, so two ship dates on the same day
                    // but with different times form separate groups.
                    if (!foc_dictWorkOrdersByShipDate.ContainsKey(foc_Object.ShipmentShipDate))
                    {
                        foc_dictWorkOrdersByShipDate.Add(foc_Object.ShipmentShipDate, new List<WorkorderConfirmationInformation>());
                    }

                    foc_dictWorkOrdersByShipDate[foc_Object.ShipmentShipDate].Add(foc_Object);
                }

                if (!String.IsNullOrEmpty(CapacityCompareType))
                {
                    StringBuilder foc_oCapacityExceeded = new StringBuilder();
                    // Check Capacity
                    foreach (DateTime foc_calculateShipDate in foc_dictWorkOrdersByShipDate.Keys)
                    {
                        // Get all the shipdates for current work orders queue for capacity calculation
                        Dictionary<int, ShipDates> foc_workOrderShipDates = new Dictionary<int, ShipDates>();
                        foreach (WorkorderConfirmationInformation foc_woConfirm in foc_dictWorkOrdersByShipDate[foc_calculateShipDate])
                        {
                            // If a work order ID appears twice under one date, only the first
                            // entry's ship dates are kept.
                            if (!foc_workOrderShipDates.ContainsKey(foc_woConfirm.WorkOrder.WorkOrderID))
                            {
                                foc_workOrderShipDates.Add(foc_woConfirm.WorkOrder.WorkOrderID, new ShipDates(foc_woConfirm.WorkOrder.PlanShipDate, foc_woConfirm.ShipmentShipDate));
                            }
                        }

                        string errorMessage = String.Empty;
                        if (DataAccess.CheckLaborPoolCapacityExceeded(
                                foc_dictWorkOrdersByShipDate[foc_calculateShipDate].ConvertAll<int>(c => c.WorkOrder.WorkOrderID),
                                foc_calculateShipDate, foc_workOrderShipDates, CapacityCompareType, ref errorMessage, foc_oConnection))
                        {
                            // Each date that exceeds capacity adds its own line to the message.
                            foc_oCapacityExceeded.AppendLine().Append("Ship Date: ").Append(foc_calculateShipDate.ToShortDateString());
                        }
                    }

                    if (foc_oCapacityExceeded.Length > 0)
                    {
                        // The question is inserted at the front after all the dates are collected,
                        // so the dialog shows the question first and then the dates.
                        foc_oCapacityExceeded.Insert(0, "As a result of changing the ship date and start dates, one or more schedules will exceed capacity. Do you want to continue?");
                        if (MessageBox.Show(foc_oCapacityExceeded.ToString(), TrackingSharedResources.Strings.CapacityExceeded, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
                        {
                            // On No, every work order in the batch gets a history entry, not only
                            // those on the dates that exceed capacity.
                            foreach (WorkorderConfirmationInformation foc_Object in WorkOrders)
                            {
                                DataAccess.AddWorkOrdersHistory(foc_Object.WorkOrder.WorkOrderID, "Work Order Not Confirmed", "Work Order is Not Confirmed");
                            }
                            return;   // Don't confirm
                        }
                    }
                }

                // No capacity exceeded, proceed with confirmation
                foreach (DateTime foc_calculateShipDate in foc_dictWorkOrdersByShipDate.Keys)
                {
                    // Update assemblies completion dates
                    List<int> foc_updateWorkOrders = foc_dictWorkOrdersByShipDate[foc_calculateShipDate].ConvertAll<int>(c => c.WorkOrder.WorkOrderID);
                    // The completion date for each group is its ship date minus
                    // ShipDateBufferDays, computed through SafeSubtractDate.
                    DataAccess.UpdateWorkOrdersLineItemsPlanShipDate(foc_updateWorkOrders, foc_calculateShipDate);

                    DateTime foc_calculateCompletionDate = DataAccess.SafeSubtractDate(foc_calculateShipDate, ShipDateBufferDays, 0);
                    DataAccess.UpdateCompletionDate(foc_updateWorkOrders, foc_calculateCompletionDate, foc_oConnection);
                }

                foreach (WorkorderConfirmationInformation woConf in WorkOrders)
                {
                    // Update "unconfirmed" start dates that are after the new ship date
                    if (woConf.WorkOrder.PlanShipDate > DateTime.MinValue)
                    {
                        // Positive when the shipment date is later than the plan date. For
                        // example, moving from the 10th to the 15th gives 5. Any partial day is
                        // truncated.
                        int differenceInDays = woConf.ShipmentShipDate.Subtract(woConf.PlanShipDate).Days;

                        // Adjust start dates for any work orders changing the ship date
                        DateTime foc_oCurrentShipDate = DataAccess.SafeSubtractDate(woConf.WorkOrder.PlanShipDate, ShipDateBufferDays, 0);
                        // The old and new anchor dates are both moved back by the same buffer, so
                        // the lead time measured from them is comparable.
                        DateTime foc_oNewShipDate = DataAccess.SafeSubtractDate(woConf.ShipmentShipDate, ShipDateBufferDays, 0);

                        // Get min and max start dates for any work orders changing the ship date
                        DateTime foc_earliestWOStart = DateTime.MinValue;
                        DateTime foc_latestWOStart = DateTime.MinValue;
                        List<int> foc_lstWorkOrders = new List<int>();
                        foc_lstWorkOrders.Add(woConf.WorkOrder.WorkOrderID);
                        // Looks up the start-date range for this one work order only, using the
                        // shared connection.
                        DataAccess.GetEarliestAndLatestStartDatesByWorkOrders(foc_lstWorkOrders, ref foc_earliestWOStart, ref foc_latestWOStart, foc_oConnection);

                        if (foc_earliestWOStart == DateTime.MinValue) 
                        {
                            // If no start date comes back, the work order's StartByDate is used as
                            // the earliest start.
                            foc_earliestWOStart = woConf.WorkOrder.StartByDate;
                        }
                        // Keeps the same working-day lead time for the new ship date. For example,
                        // if 8 working days separate the earliest start from the old anchor, the
                        // new earliest start is the new anchor minus 8.
                        DateTime foc_earliestAssemblyStart = DataAccess.SafeSubtractDate(foc_oNewShipDate, DataAccess.GetNumWorkingDays(foc_earliestWOStart, foc_oCurrentShipDate, 0), 0);

                        // Passes both the day shift and the recomputed earliest start, so the
                        // assembly start dates follow the ship date change.
                        DataAccess.UpdateAssemblyStartDateByWorkOrderID(woConf.WorkOrder.WorkOrderID, differenceInDays, foc_earliestAssemblyStart, 0, foc_oConnection);
                    }
                }

                // Confirm Work Orders
                DataAccess.ConfirmWorkOrder(WorkOrders.ConvertAll<WorkOrder>(c => c.WorkOrder), true, foc_oConnection);
            }
        }

        /// <summary>
        /// Picks the rush or non-rush message and caption from the flag; returns true only when the
        /// user answers Yes.
        /// </summary>
        public static bool PromptForMarkAsRushOrRemoveRush(bool MarkAsRush)
        {
            string foc_sMessageToDisplay = MarkAsRush ? TrackingSharedResources.Strings.DoYouWantToMarkThisWorkOrderAndAllOfItsAssembliesAsRush : TrackingSharedResources.Strings.DoYouWantToMarkThisWorkOrderAndAllOfItsAssembliesAsNonRush;
            string foc_sCaption = MarkAsRush ? TrackingSharedResources.Strings.RushWorkOrder : TrackingSharedResources.Strings.RemoveRushWorkOrder;
            return (ZALDETIABox.Show(foc_sMessageToDisplay, foc_sCaption, MessageBoxButtons.YesNo, System.Drawing.SystemIcons.Question) == DialogResult.Yes);
        }
    }
}
