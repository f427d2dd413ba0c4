using System.Collections.Generic;
using System.Text;

namespace ZALDETIA.IDataAccess
{
    /// <summary>
    /// Wrapper class for a list of LockToRecord entries.
    /// </summary>
    public class LockToRecordList : List<LockToRecord>
    {
        /// <summary>
        /// Clones the LockToRecordList to a new list.
        /// </summary>
        /// <returns></returns>
        public LockToRecordList Clone()
        {
            // Each entry is cloned, so the new list shares no LockToRecord instances with this
            // one.
            LockToRecordList oLockToRecordList = new LockToRecordList();

            foreach (LockToRecord oLockToRecord in this)
            {
                oLockToRecordList.Add(oLockToRecord.Clone());
            }

            return oLockToRecordList;
        }

        /// <summary>
        /// Build the delimitated string for the list.
        /// </summary>
        /// <returns>Delimitated string.</returns>
        public string DelimitatedString()
        {
            // Records are joined with ";" in list order, so two records give something like
            // "42:…;43:…".
            StringBuilder oBuffer = new StringBuilder();

            foreach (LockToRecord item in this)
            {
                if (oBuffer.ToString().Length > 0)
                    oBuffer.Append(";");

                oBuffer.Append(item.DelimitatedString());
            }

            return oBuffer.ToString();
        }

        /// <summary>
        /// Updates the parent ID that each entry in the list reflects.
        /// </summary>
        /// <param name="ID">New parent ID.</param>
        public void UpdateLockID(int ID)
        {
            // Writes the new lock ID into each entry's LockID and leaves each entry's own ID
            // unchanged.
            foreach (LockToRecord oLockToRecord in this)
            {
                oLockToRecord.LockID = ID;
            }
        }
    }
}
