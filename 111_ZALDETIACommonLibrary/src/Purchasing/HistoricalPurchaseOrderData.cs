/*
 * Records one change to a purchased part, pairing old and new values for status, item location and
 * quantities, along with the related lot, landed-cost and vendor-discount updates. The constructor
 * fixes the user, the machine, both statuses and the time, and these have private setters. Every
 * other field is set afterwards and stays null unless a caller assigns it.
 */
using System;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    public class HistoricalPurchaseOrderData
    {
        public int? PurchaseOrderHistoryId { get; set; }
        public DateTime ScanDate { get; private set; }
        public Guid UserId { get; private set; }
        public Guid MachineId { get; private set; }

        public PurchasedPartStatusEnum OldStatus { get; private set; }
        public PurchasedPartStatusEnum NewStatus { get; private set; }

        public int? ItemMasterId { get; set; }
        public int? OldItemLocationId { get; set; }
        public int? NewItemLocationId { get; set; }

        public double? OldReceivedQuantity { get; set; }
        public double? NewReceivedQuantity { get; set; }

        public double? OldOnHandQuantity { get; set; }
        public double? NewOnHandQuantity { get; set; }

        public double? OldAvailableQuantity { get; set; }
        public double? NewAvailableQuantity { get; set; }

        public double? OldOrderedQuantity { get; set; }
        public double? NewOrderedQuantity { get; set; }

        public int? LotId { get; set; }
        public string LotUpdate { get; set; }

        public int? LandedCostId { get; set; }
        public string LandedCostFieldUpdates { get; set; }

        public int? VendorDiscountId { get; set; }
        public string VendorDiscountFieldUpdates { get; set; }

        public string ExceptionStackTrace { get; set; }

        public HistoricalPurchaseOrderData(Guid userId, Guid machineId, PurchasedPartStatusEnum previousStatus, PurchasedPartStatusEnum newStatus)
        {
            // ScanDate is local machine time, taken when the object is built.
            this.ScanDate = DateTime.Now;
            this.UserId = userId;
            this.MachineId = machineId;
            this.OldStatus = previousStatus;
            this.NewStatus = newStatus;
        }
    }
}
