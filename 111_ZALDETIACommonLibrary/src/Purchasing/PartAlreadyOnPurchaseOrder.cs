/*
 * Describes a purchased part found on an existing purchase order, with the order, vendor,
 * location, line and part-sequence details a caller needs to list it. The constructor sets each
 * public field, but the fields stay writable afterwards. CompareTo supplies the order used when a
 * list of these is sorted.
 */
using System;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    public class PartAlreadyOnPurchaseOrder : IComparable<PartAlreadyOnPurchaseOrder>
    {
        public int PurchaseOrderNumber;
        public int PurchaseOrderID;
        public string VendorName;
        public string LocationName;
        public int PurchasedPartID;
        public PurchasedPartStatusEnum PurchasedPartStatus;
        public int LineNumber;
        public string PartCode;
        public int PartSequenceID;
        public int PartSequenceNumber;
        
        public PartAlreadyOnPurchaseOrder(int PurchaseOrderNumber, int PurchaseOrderID, string VendorName, string LocationName, int PurchasedPartID, PurchasedPartStatusEnum PurchasedPartStatus
            , int LineNumber, string PartCode, int PartSequenceID, int PartSequenceNumber)
        {
            this.PurchaseOrderNumber = PurchaseOrderNumber;
            this.PurchaseOrderID = PurchaseOrderID;
            this.VendorName = VendorName;
            this.LocationName = LocationName;
            this.PurchasedPartID = PurchasedPartID;
            this.PurchasedPartStatus = PurchasedPartStatus;
            this.LineNumber = LineNumber;
            this.PartCode = PartCode;
            this.PartSequenceID = PartSequenceID;
            this.PartSequenceNumber = PartSequenceNumber;
        }

        /// <summary>
        /// Sort by PO number, lineNumber, and then sequence number.
        /// </summary>
        /// <param name="other"></param>
        /// <returns></returns>
        public int CompareTo(PartAlreadyOnPurchaseOrder other)
        {
            int nCompareResult = Convert.ToInt32(this.PurchaseOrderNumber).CompareTo(Convert.ToInt32(other.PurchaseOrderNumber));
            if (nCompareResult == 0)
                nCompareResult = this.LineNumber.CompareTo(other.LineNumber);
            if (nCompareResult == 0)
                nCompareResult = this.PartSequenceNumber.CompareTo(other.PartSequenceNumber);
            return nCompareResult;
        }
    }
}
