using System;


namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class BackOrder
    {
        public int            BackOrderID { get; set; }
        /// <summary>
        /// BackOrderReason is left null by default, unlike the string members.
        /// </summary>
        public BackOrderReason BackOrderReason { get; set; }

        /// <summary>
        /// Strings default to empty so callers can use them without null checks.
        /// </summary>
        public string BackOrderComment { get; set; } = string.Empty;
        // comes from what's entered at backorder time

        public int WorkOrderID { get; set; }


        public DateTime BackOrderDate { get; set; }

        public string UserName { get; set; } = string.Empty;
        // comes from users at backorder time

        public string PreviousExternalShipment { get; set; } = string.Empty;
        // comes from what's entered at return-to-orderlist time: Client Shipment Number

        public string PreviousInternalShipment { get; set; } = string.Empty;
        // comes from what's entered at return-to-orderlist time: Production Shipment Number
    }

    public class BackOrderReason
    {
        /// <summary>
        /// Reason starts empty, so ToString never returns null unless Reason is set to null later.
        /// </summary>
        public BackOrderReason()
        {
            this.Reason = string.Empty;
        }

        public int BackOrderReasonID { get; set; }
        public string Reason { get; set; }

        public override string ToString()
        {
            return this.Reason;
        }
    }
}
