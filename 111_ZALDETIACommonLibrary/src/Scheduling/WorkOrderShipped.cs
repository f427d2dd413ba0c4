using System;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// Object to Represent rows from the LineItemShipped table
    /// </summary>
    /// <remarks>
    /// This is needed because we need to know the qty that was shipped on a line item this
    /// corresponds to partials in the line item table 
    /// </remarks>
    public class WorkOrderShipped
    {

        #region Private Members

        /// <summary>
        /// GUID that represnets the LineItemShippedID that is the PK for this row
        /// </summary>
        private Guid m_gLineITemShippedID;
        /// <summary>
        /// GUID that represents the ForeignKey into the LineItems to which this is mapped
        /// </summary>
        private Guid m_gLineItemID;
        /// <summary>
        /// Qty shipped for this row
        /// </summary>
        private double m_fQtyShipped;
        /// <summary>
        /// Qty ordered for this row
        /// </summary>
        private double m_fQtyOrdered;
        /// <summary>
        /// DateTime this item was Shipped out
        /// </summary>
        private DateTime m_dtDateShipped;
        /// <summary>
        /// Free-text notes for the shipment. They start empty, not null.
        /// </summary>
        private string m_sNotes;
        /// <summary>
        /// ShippingZone Object for this row
        /// </summary>
        private ShippingZone m_oShippingZone;
        /// <summary>
        /// ShippingMethod Object for this row
        /// </summary>
        private ShippingMethod m_oShippingMethod;
        /// <summary>
        /// TruckingMethod Object for this row
        /// </summary>
        private TruckingMethod m_oTruckingMethod;
        /// <summary>
        /// Tracking Number associated with this row of WorkOrderShipped
        /// </summary>
        private string m_sTrackingNumber;


        #endregion

        #region Constructor

        /// <summary>
        /// Creates a new instance of the WorkOrderShipped class
        /// </summary>
        public WorkOrderShipped()
        {
            // new Guid() is equal to Guid.Empty, so both IDs start unassigned.
            m_gLineITemShippedID = new Guid();
            m_gLineItemID = Guid.Empty;
            m_fQtyShipped = 0.0;
            m_fQtyOrdered = 0.0;
            // MinValue stands for "no ship date" because DateTime cannot be null.
            m_dtDateShipped = DateTime.MinValue;
            m_sNotes = "";
            // The zone, method and trucking objects are created eagerly, so the ...Obj properties
            // are never null on a new instance. Their setters still accept null.
            m_oShippingZone = new ShippingZone();
            m_oShippingMethod = new ShippingMethod();
            m_oTruckingMethod = new TruckingMethod();
            m_sTrackingNumber = "";

        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Gets or Sets the LineItemShippedID for this work order completed item
        /// </summary>
        public Guid LineItemShippedID
        {
            get { return m_gLineITemShippedID; }
            set { m_gLineITemShippedID = value; }
        }

        /// <summary>
        /// Gets OR Sets the LineItemID of the Item to which this WorkOrderCompleted
        /// object is mapped
        /// </summary>
        public Guid LineItemID
        {
            get { return m_gLineItemID; }
            set { m_gLineItemID = value; }
        }

        /// <summary>
        /// Gets or Sets the qty that was actually completed
        /// </summary>
        public double QtyShipped
        {
            get { return m_fQtyShipped; }
            set { m_fQtyShipped = value; }
        }

        /// <summary>
        /// Gets OR Sets the Qty that has been ordered. Kind of offset
        /// </summary>
        public double QtyOrdered
        {
            // Stored next to QtyShipped, but no relation between the two is enforced. Several rows
            // for one LineItemID record partial shipments.
            get { return m_fQtyOrdered; }
            set { m_fQtyOrdered = value; }
        }

        /// <summary>
        /// Gets or Sets the DateTime that this portion of the line item was
        /// marked as complete
        /// </summary>
        public DateTime DateShipped
        {
            get { return m_dtDateShipped; }
            set { m_dtDateShipped = value; }
        }

        /// <summary>
        /// Gets or Sets the Notes for this portion of the line item
        /// </summary>
        public string Notes
        {
            get { return m_sNotes; }
            set { m_sNotes = value; }
        }

        /// <summary>
        /// Gets or Sets the Shipping Zone for this shipped Item
        /// </summary>
        public ShippingZone ShippingZoneObj
        {
            get { return m_oShippingZone; }
            set { m_oShippingZone = value; }
        }

        /// <summary>
        /// Gets or Sets the Shipping Method for this Shipped item
        /// </summary>
        public ShippingMethod ShippingMethodObj
        {
            get { return m_oShippingMethod; }
            set { m_oShippingMethod = value; }
        }

        /// <summary>
        /// Gets or Sets the Trucking Method for the this shipped item
        /// </summary>
        public TruckingMethod TruckingMethodObj
        {
            get { return m_oTruckingMethod; }
            set { m_oTruckingMethod = value; }
        }

        /// <summary>
        /// Gets or Sets the Tracking Number associated with this shipment
        /// </summary>
        public string TrackingNumber
        {
            get { return m_sTrackingNumber; }
            set { m_sTrackingNumber = value; }
        }

        #endregion
    }
}
