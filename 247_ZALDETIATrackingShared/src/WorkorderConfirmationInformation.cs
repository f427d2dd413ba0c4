/*
 * Groups a WorkOrder with its plan ship, shipment ship and start dates. The constructor sets each
 * date to DateTime.MinValue and the work order to null, marking them as not yet filled.
 */
using System;

namespace ZALDETIA.TrackingShared
{
    public class WorkorderConfirmationInformation
    {
        public DateTime PlanShipDate { get; set; }
        public DateTime ShipmentShipDate { get; set; }
        public DateTime StartDate { get; set; }
        public WorkOrder WorkOrder { get; set; }

        public WorkorderConfirmationInformation()
        {
            PlanShipDate = DateTime.MinValue;
            ShipmentShipDate = DateTime.MinValue;
            StartDate = DateTime.MinValue;
            this.WorkOrder = null;
        }   
    }
}
