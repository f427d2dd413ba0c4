using System;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// This class represents the object that is in the WorkOrderCompleted table
    /// </summary>
    public class WorkOrderCompleted
    {
        /// <summary>
        /// Int to hold the WorkOrderCompletedID for this Completed DataRow
        /// </summary>
        private int gWorkOrderCompletedID;
        /// <summary>
        /// Guid that represents the Line Item that this Complete Row is mapped to
        /// </summary>
        private Guid gLineItemID;
        /// <summary>
        /// Double that holds the Quantity Ordered
        /// </summary>
        private double fQtyOrdered;
        /// <summary>
        /// Double that holds the Quantity Completed
        /// </summary>
        private double fQtyCompleted;
        /// <summary>
        /// DateTime that stores the Date Completed
        /// </summary>
        private DateTime dtDateCompleted;
        /// <summary>
        /// String to hold the Location, if one exists
        /// </summary>
        private string sLocation;
        /// <summary>
        /// String to hold any possible notes
        /// </summary>
        private string sNotes;
        /// <summary>
        /// Bool to determine if this was from the Packing Slip page
        /// </summary>
        private bool bPackingSlip;

        /// <summary>
        /// Creates a new instance of the WorkOrderCompleted class
        /// </summary>
        public WorkOrderCompleted()
        {
            // This ID is an int, unlike the Guid keys on the other scheduling objects. 0 means no
            // row ID has been assigned yet.
            gWorkOrderCompletedID = 0;
            gLineItemID = Guid.Empty;
            // The quantities are doubles, so fractional amounts are allowed. Nothing here keeps
            // QtyCompleted at or below QtyOrdered, and nothing keeps either one non-negative.
            fQtyOrdered = 0.0;
            fQtyCompleted = 0.0;
            // DateTime is a value type, so MinValue stands for "no completion date". Test for it
            // instead of null.
            dtDateCompleted = DateTime.MinValue;
            sLocation = "";
            sNotes = "";
            // A new object is treated as not coming from the packing slip page until this is set.
            bPackingSlip = false;
            
        }

        /// <summary>
        /// Gets oer Sets the WorkOrderCompletedID for this work order completed item
        /// </summary>
        public int WorkOrderCompletedID
        {
            get { return gWorkOrderCompletedID; }
            set { gWorkOrderCompletedID = value; }
        }

        /// <summary>
        /// Gets OR Sets the LineItemID of the Item to which this WorkOrderCompleted
        /// object is mapped
        /// </summary>
        public Guid LineItemID
        {
            get { return gLineItemID; }
            set { gLineItemID = value; }
        }

        /// <summary>
        /// Gets OR Sets the Qty that has been ordered. Kind of offset
        /// </summary>
        public double QtyOrdered
        {
            get { return fQtyOrdered; }
            set { fQtyOrdered = value; }
        }

        /// <summary>
        /// Gets or Sets the qty that was actually completed
        /// </summary>
        public double QtyCompleted
        {
            get { return fQtyCompleted; }
            // Stored as given. Partial completions of one line item are separate objects that
            // share the same LineItemID.
            set { fQtyCompleted = value; }
        }

        /// <summary>
        /// Gets or Sets the DateTime that this portion of the line item was
        /// marked as complete
        /// </summary>
        public DateTime DateCompleted
        {
            get { return dtDateCompleted; }
            set { dtDateCompleted = value; }
        }

        /// <summary>
        /// Gets or Sets the Location of for this portion of the line item
        /// </summary>
        public string Location
        {
            get { return sLocation; }
            set { sLocation = value; }
        }

        /// <summary>
        /// Gets or Sets the Notes for this portion of the line item
        /// </summary>
        public string Notes
        {
            get { return sNotes; }
            set { sNotes = value; }
        }

        /// <summary>
        /// Gets or Sets the Bool that determines if this was from the
        /// Packing Slips page
        /// </summary>
        public bool PackingSlip
        {
            get { return bPackingSlip; }
            set { bPackingSlip = value; }
        }

    }
}
