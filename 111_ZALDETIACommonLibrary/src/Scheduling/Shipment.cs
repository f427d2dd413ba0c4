/*
 * Describes one shipment: its status, key dates, shipping method and zone, tracking number, and
 * the work order groups it carries.
 */
using System;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class Shipment
    {
        /// <summary>
        /// IDs start at 0 or Guid.Empty, dates at DateTime.MinValue and text at empty strings. The
        /// name comes from the Unassigned resource string, and WorkOrderGroups starts as an empty
        /// list, so no property is null on a new instance.
        /// </summary>
        public Shipment()
        {
            this.ID = 0;
            this.ShipmentNumber = 0;
            this.Name = CommonLibraryResources.Strings.Unassigned;
            this.Notes = "";
            this.Status = ShipmentStatus.NotLoaded;
            this.CreationDate = DateTime.MinValue;
            this.ShipDate = DateTime.MinValue;
            this.LoadDate = DateTime.MinValue;
            this.ReturnDate = DateTime.MinValue;
            this.ShippingMethodID = Guid.Empty;
            this.ShippingMethod = "";
            this.ShippingZoneID = Guid.Empty;
            this.ShippingZone = "";
            this.TrackingNumber = "";
            this.WorkOrderGroups = new WorkOrderGroupList();
        }

        /// <summary>
        /// Displays the shipment number rather than the name, so a new instance shows "0".
        /// </summary>
        public override string ToString()
        {
            return this.ShipmentNumber.ToString();
        }

        public int             ID { get; set; }
        public int             ShipmentNumber { get; set; }
        public string          Name { get; set; }
        public string          Notes { get; set; }
        public ShipmentStatus Status { get; set; }
        public DateTime        CreationDate { get; set; }
        public DateTime        ShipDate { get; set; }
        public DateTime        LoadDate { get; set; }
        public DateTime        ReturnDate { get; set; }
        public Guid            ShippingMethodID { get; set; }
        public string          ShippingMethod { get; set; }
        public Guid            ShippingZoneID { get; set; }
        public string          ShippingZone { get; set; }
        public string          TrackingNumber { get; set; }
        [Serialization(false)]
        public WorkOrderGroupList WorkOrderGroups { get; set; }
    }
}
