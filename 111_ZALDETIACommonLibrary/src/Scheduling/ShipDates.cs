/*
 * Pairs a planned ship date with a shipment's ship date, both set by the constructor and freely
 * changeable afterwards.
 */
using System;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class ShipDates
    {
        public ShipDates(DateTime planShipDate, DateTime shipmentShipDate)
        {
            this.PlanShipDate = planShipDate;
            this.ShipmentShipDate = shipmentShipDate;
        }

        public DateTime PlanShipDate { get; set; }

        public DateTime ShipmentShipDate { get; set; }
    }
}
