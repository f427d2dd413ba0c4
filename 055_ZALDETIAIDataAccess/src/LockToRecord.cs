using System;
using System.ComponentModel;
using System.Linq;
using System.Text;

namespace ZALDETIA.IDataAccess
{
    /// <summary>
    /// Stores each record locked and the order in which the record IDs were
    /// received/should be processed.
    /// </summary>
    public class LockToRecord
    {
        /// <summary>
        /// ID of the lock.
        /// </summary>
        public int ID { get; set; }

        /// <summary>
        /// ID of the lock.
        /// </summary>
        public int LockID { get; set; }

        /// <summary>
        /// Order of where this lock belongs to within the list of IDs passed to
        /// the lock methods.
        /// </summary>
        public int Order { get; set; }

        /// <summary>
        /// ID of the record being locked.
        /// </summary>
        public int RecordID { get; set; }

        /// <summary>
        /// Unique ID of the record being locked (use when record has no corresponding INT value).
        /// </summary>
        public Guid RecordGuid { get; set; }

        /// <summary>
        /// Constructor for LockToRecord.
        /// </summary>
        public LockToRecord()
            : this(-1, -1, -1, -1, Guid.Empty)
        {
            // Do nothing else.
        }

        /// <summary>
        /// Constructor for LockToRecord.
        /// </summary>
        /// <param name="iID">ID for the LockToRecord.</param>
        public LockToRecord(int iID)
            : this(iID, -1, -1, -1, Guid.Empty)
        {
            // Do nothing else.
        }

        /// <summary>
        /// Creates a new instance of the LockToRecord class.
        /// </summary>
        /// <param name="iID">ID of the LockToRecord.</param>
        /// <param name="iLockID">ID of the Lock.</param>
        public LockToRecord(int iID, int iLockID)
            : this(iID, iLockID, -1, -1, Guid.Empty)
        {
            // Do nothing else.
        }

        /// <summary>
        /// Creates a new instance of the LockToRecord class.
        /// </summary>
        /// <param name="iID">ID for the LockToRecord.</param>
        /// <param name="iLockID">ID of the Lock.</param>
        /// <param name="iOrder">Order of the LockToRecord record.</param>
        public LockToRecord(int iID, int iLockID, int iOrder)
            : this(iID, iLockID, iOrder, -1, Guid.Empty)
        {
            // Do nothing else.
        }

        /// <summary>
        /// Creates a new instance of the LockToRecord class.
        /// </summary>
        /// <param name="iID">ID for the LockToRecord.</param>
        /// <param name="iLockID">ID of the Lock.</param>
        /// <param name="iOrder">Order of the LockToRecord record.</param>
        /// <param name="iRecordID">ID of the record being locked.</param>
        public LockToRecord(int iID, int iLockID, int iOrder, int iRecordID)
            : this(iID, iLockID, iOrder, iRecordID, Guid.Empty)
        {
            // Do nothing else.
        }

        /// <summary>
        /// Creates a new instance of the LockToRecord class.
        /// </summary>
        /// <param name="iID">ID for the LockToRecord.</param>
        /// <param name="iLockID">ID of the Lock.</param>
        /// <param name="iOrder">Order of the LockToRecord record.</param>
        /// <param name="iRecordID">ID of the record being locked.</param>
        /// <param name="gRecordGuid">GUID of the record that is being locked.</param>
        public LockToRecord(int iID, int iLockID, int iOrder, int iRecordID, Guid gRecordGuid)
        {
            ID = iID;
            LockID = iLockID;
            Order = iOrder;
            RecordGuid = gRecordGuid;
            RecordID = iRecordID;
        }

        /// <summary>
        /// Clones the lock to a new object.
        /// </summary>
        /// <returns></returns>
        public LockToRecord Clone()
        {
            // RecordGuid is a value type, so this copy shares no state with the source.
            LockToRecord oLockToRecord = new LockToRecord();
            oLockToRecord.ID = this.ID;
            oLockToRecord.LockID = this.LockID;
            oLockToRecord.Order = this.Order;
            oLockToRecord.RecordGuid = this.RecordGuid;
            oLockToRecord.RecordID = this.RecordID;            

            return oLockToRecord;
        }

        /// <summary>
        /// Converts the LockToRecord object into a colon-delimitated string excuding the
        /// properties, ID, LockID, and Order.
        /// </summary>
        /// <returns>Colon-delimitated string.</returns>
        public string DelimitatedString()
        {
            StringBuilder oBuffer = new StringBuilder();
            String sName = String.Empty;
            Object oValue = null;
            PropertyDescriptorCollection Properties = TypeDescriptor.GetProperties(this);

            foreach (PropertyDescriptor item in Properties)
            {
                sName = item.Name;
                oValue = item.GetValue(this);
                // Adding a public property to this class adds a field to this string, which
                // changes the key format.
                if ((sName != "ID") && (sName != "LockID") && (sName != "Order"))
                {
                    // A colon separates fields but none leads the first one; a null property value
                    // would throw at ToString.
                    if (oBuffer.ToString().Length > 0)
                        oBuffer.Append(":");

                    oBuffer.Append(oValue.ToString());
                }
            }

            return oBuffer.ToString();
        }
    }
}
