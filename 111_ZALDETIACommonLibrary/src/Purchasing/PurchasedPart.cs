/*
 * Holds one purchased-part record as plain get/set state: identifiers, a part sequence number and
 * its status, ordered, received and stock quantities, expected, actual and last receive dates,
 * previous-value snapshots, storage location strings, and work order, quote and line item
 * references. No member computes or checks anything; each property simply reads or writes its own
 * storage. Clone builds a new instance through the default constructor and then copies each of the
 * 27 public properties, so a property added later stays out of copies unless it is also added
 * there.
 */
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    public class PurchasedPart
    {
        /// <summary>
        /// The numeric, flag and status fields below keep the language defaults (0, false and the
        /// enum's zero value) until a setter runs; the constructor only restates 0 for the two ID
        /// fields.
        /// </summary>
        private int m_iPurchasedPartID;
        private int m_iPartSequenceID;        
        private bool m_IsOverwriteExpectedDate;
        private int m_iAssemblySequenceNumber;
        private double m_fQuantity;
        private double m_fQuantityReceived;
        private double m_fQuantityStock;
        private double m_fQuantityStockReceived;
        private double m_fPreviousQuantityReceived;
        private double m_fPreviousQuantityOrdered;
        private double m_fPreviousQuantityCommitted;
        /// <summary>
        /// Status, PreviousStatus and PartSequenceStatus are independent: setting one never updates
        /// the others, so a caller that wants PreviousStatus to hold the old value must copy it
        /// before assigning Status.
        /// </summary>
        private PurchasedPartStatusEnum m_eStatus;
        private PurchasedPartStatusEnum m_ePreviousStatus;
        private PurchasedPartStatusEnum m_ePartSequenceStatus;

        /// <summary>
        /// String fields start as empty strings and dates as DateTime.MinValue, so an unset record
        /// reads as empty rather than null; a setter can still store null.
        /// </summary>
        private string m_sStockUoM = string.Empty;
        private System.DateTime m_dtExpectedReceiveDate = System.DateTime.MinValue;
        private string m_sPartSequenceNumber = string.Empty;
        private System.DateTime m_dtActualReceivedDate = System.DateTime.MinValue;
        private System.DateTime m_dtLastReceivedDate = System.DateTime.MinValue;
        private string m_sWorkOrderNumber = string.Empty;
        private string m_sQuoteNumber = string.Empty;
        private string m_sLineItemMasterNumber = string.Empty;

        /// <summary>
        /// Rack, Slot and the two location properties are auto-properties with no initializer, so
        /// without these assignments they would read as null on a new instance; PartID, also an
        /// auto-property, is left at 0.
        /// </summary>
        public PurchasedPart()
        {
            m_iPurchasedPartID = 0;
            m_iPartSequenceID = 0;
            this.Rack = string.Empty;
            this.Slot = string.Empty;
            this.PartSequencesLocation = string.Empty;
            this.PartSequencesSubLocation = string.Empty;
        }

        /// <summary>
        /// Returns object, so callers cast the result to PurchasedPart. Every value copied is a
        /// double, int, bool, enum, DateTime or string, so changing a property on the copy does not
        /// affect the original. The initializer runs after the constructor, so a null Rack on the
        /// source overwrites the empty-string default and the copy gets null too.
        /// </summary>
        public object Clone()
        {
            return new PurchasedPart()
            {
                ActualReceiveDate = this.ActualReceiveDate,
                AssemblySequenceNumber = this.AssemblySequenceNumber,
                ExpectedReceiveDate = this.ExpectedReceiveDate,
                HasOverwrittenExpectedDate = this.HasOverwrittenExpectedDate,
                LastReceivedDate = this.LastReceivedDate,
                PartSequenceID = this.PartSequenceID,
                PartSequenceNumber = this.PartSequenceNumber,
                PartSequenceStatus = this.PartSequenceStatus,
                PreviousQuantityReceived = this.PreviousQuantityReceived,
                PreviousStatus = this.PreviousStatus,
                PurchasedPartID = this.PurchasedPartID,
                Quantity = this.Quantity,
                QuantityReceived = this.QuantityReceived,
                QuantityStock = this.QuantityStock,
                QuantityStockReceived = this.QuantityStockReceived,
                Status = this.Status,
                StockUoM = this.StockUoM,
                PreviousQuantityOrdered = this.PreviousQuantityOrdered,
                PreviousQuantityCommitted = this.PreviousQuantityCommitted,
                Rack = this.Rack,
                Slot = this.Slot,
                PartSequencesLocation = this.PartSequencesLocation,
                PartSequencesSubLocation = this.PartSequencesSubLocation,
                WorkOrderNumber = this.WorkOrderNumber,
                QuoteNumber = this.QuoteNumber,
                LineItemMasterLineNumber = this.LineItemMasterLineNumber,
                PartID = this.PartID
            };
        }

        public int PurchasedPartID
        {
            get { return m_iPurchasedPartID; }
            set { m_iPurchasedPartID = value; }
        }

        public int PartSequenceID
        {
            get { return m_iPartSequenceID; }
            set { m_iPartSequenceID = value; }
        }

        public int PartID { get; set; }

        public int AssemblySequenceNumber
        {
            get { return m_iAssemblySequenceNumber; }
            set { m_iAssemblySequenceNumber = value; }
        }

        public string PartSequenceNumber
        {
            get { return m_sPartSequenceNumber; }
            set { m_sPartSequenceNumber = value; }
        }

        public string StockUoM
        {
            get { return m_sStockUoM; }
            set { m_sStockUoM = value; }
        }
        public System.DateTime ExpectedReceiveDate
        {
            get { return m_dtExpectedReceiveDate; }
            set { m_dtExpectedReceiveDate = value; }
        }

        /// <summary>
        /// HasOverwrittenExpectedDate reads and writes m_IsOverwriteExpectedDate; setting
        /// ExpectedReceiveDate does not change this flag.
        /// </summary>
        public bool HasOverwrittenExpectedDate
        {
            get { return m_IsOverwriteExpectedDate; }
            set { m_IsOverwriteExpectedDate = value; }
        }
        
        public System.DateTime ActualReceiveDate
        {
            get { return m_dtActualReceivedDate; }
            set { m_dtActualReceivedDate = value; }
        }
        public System.DateTime LastReceivedDate
        {
            get { return m_dtLastReceivedDate; }
            set { m_dtLastReceivedDate = value; }
        }

        public string LineItemMasterLineNumber
        {
            get { return m_sLineItemMasterNumber; }
            set { m_sLineItemMasterNumber = value; }
        }

        public PurchasedPartStatusEnum Status
        {
            get { return m_eStatus; }
            set { m_eStatus = value; }
        }
        public PurchasedPartStatusEnum PreviousStatus
        {
            get { return m_ePreviousStatus; }
            set { m_ePreviousStatus = value; }
        }
        public PurchasedPartStatusEnum PartSequenceStatus
        {
            get { return m_ePartSequenceStatus; }
            set { m_ePartSequenceStatus = value; }
        }

        /// <summary>
        /// Quantities are doubles, so fractional amounts are allowed; no setter rejects negative
        /// values or keeps QuantityReceived within Quantity.
        /// </summary>
        public double Quantity
        {
            get { return m_fQuantity; }
            set { m_fQuantity = value; }
        }
        public double QuantityReceived
        {
            get { return m_fQuantityReceived; }
            set { m_fQuantityReceived = value; }
        }
        public double QuantityStock
        {
            get { return m_fQuantityStock; }
            set { m_fQuantityStock = value; }
        }
        public double QuantityStockReceived
        {
            get { return m_fQuantityStockReceived; }
            set { m_fQuantityStockReceived = value; }
        }
        /// <summary>
        /// The Previous quantities are separate stored values, not computed from the current ones;
        /// they change only when set.
        /// </summary>
        public double PreviousQuantityReceived
        {
            get { return m_fPreviousQuantityReceived; }
            set { m_fPreviousQuantityReceived = value; }
        }
        public double PreviousQuantityOrdered
        {
            get { return m_fPreviousQuantityOrdered; }
            set { m_fPreviousQuantityOrdered = value; }
        }
        public double PreviousQuantityCommitted
        {
            get { return m_fPreviousQuantityCommitted; }
            set { m_fPreviousQuantityCommitted = value; }
        }
        
        /// <summary>
        /// Rack, Slot and the two location strings are auto-properties; the other string properties
        /// use explicit fields that carry their own empty-string initializers.
        /// </summary>
        public string Rack { get; set; }
        public string Slot { get; set; }
        public string PartSequencesLocation { get; set; }
        public string PartSequencesSubLocation { get; set; }
        public string WorkOrderNumber { get { return m_sWorkOrderNumber; } set { m_sWorkOrderNumber = value; } }

        public string QuoteNumber { get { return m_sQuoteNumber; } set { m_sQuoteNumber = value; } }
    }
}
