using System;
using System.Collections.Generic;

namespace ZALDETIA.IDataAccess
{
    /// <summary>
    /// Generic helper methods for creation of locks.
    /// </summary>
    public static class LockHelper
    {
        /// <summary>
        /// Create a Lock for CMT Login.
        /// </summary>
        /// <param name="userID">ID of the CMT user. There is one lock for each CMT login data</param>
        /// <param name="userName">User name of the CMT user.</param>
        /// <returns>Instance of Lock object.</returns>
        public static Lock CreateCMTLoginLock(Guid userID, string userName)
        {
            // Has no record ID, so the one record entry keeps the -1 defaults and the lock is
            // keyed by the user.
            return LockHelper.CreateLock(LockTypes.CMTLogin, userID, userName);
        }

        /// <summary>
        /// Create a Lock for brand centralized filter rule item.
        /// </summary>
        /// <param name="BrandID">ID of the brand associated with this lock.</param>
        /// <param name="UserID">ID of the user.</param>
        /// <param name="UserName">User name of the user.</param>
        /// <returns>Instance of Lock object.</returns>
        public static Lock CreateBrandCentralizedProductFilterRuleLock(int BrandID, Guid UserID, string UserName)
        {
            return CreateLock(LockTypes.CentralizedProductFilterRule, BrandID, UserID, UserName);
        }

        /// <summary>
        /// Create a Lock for an ApiMessageQueue.
        /// </summary>
        /// <param name="messageID">ID of the message associated with this lock.</param>
        /// <param name="userID">ID of the user.</param>
        /// <param name="username">User name of the user.</param>
        /// <returns>Instance of Lock object.</returns>
        public static Lock CreateApiMessageQueueLock(int messageID, Guid userID, String username)
        {
            return CreateLock(LockTypes.ApiMessageQueueMessage, messageID, userID, username);
        }

        /// <summary>
        /// Create a Lock for a specific installation record.
        /// </summary>
        /// <param name="type">Type of lock to use.</param>
        /// <param name="recordGuid">Guid of the installation record.</param>
        /// <param name="userID">ID of the user.</param>
        /// <param name="userName">User name of the user.</param>
        /// <returns>Instance of Lock object.</returns>
        public static Lock CreateInstallationLock(LockTypes type, Guid recordGuid, Guid userID, String userName)
        {
            // The caller picks the lock type; the record is identified by Guid, so RecordID stays
            // -1.
            return CreateLock(type, recordGuid, userID, userName);
        }

        #region GeneralPurpose methods
        /// <summary>
        /// Generic lock creator for locks that only deal with user-level items.
        /// </summary>
        /// <param name="eType">Type of lock.</param>
        /// <param name="UserID">ID of the user.</param>
        /// <param name="UserName">Name of the user.</param>
        /// <returns>Newly-created Lock object.</returns>
        private static Lock CreateLock(LockTypes eType, Guid UserID, String UserName)
        {
            // The single entry added below has Order, RecordID and RecordGuid all at their
            // defaults.
            Lock oLock = new Lock();
            oLock.LockToRecords = new LockToRecordList();
            oLock.Type = eType;
            oLock.UserID = UserID;
            oLock.UserName = UserName;
            // Add one new LockToRecord entry.
            oLock.LockToRecords.Add(new LockToRecord());
            return oLock;
        }

        /// <summary>
        /// Generic lock creator for locks that only deal with a single ID per lock.
        /// </summary>
        /// <param name="eType">Type of lock.</param>
        /// <param name="RecordID">ID of the record being locked.</param>
        /// <param name="UserID">ID of the user.</param>
        /// <param name="UserName">Name of the user.</param>
        /// <returns>Newly-created Lock object.</returns>
        private static Lock CreateLock(LockTypes eType, int RecordID, Guid UserID, String UserName)
        {
            // Order starts at 1; RecordGuid stays Guid.Empty on this integer-keyed record.
            Lock oLock = new Lock();
            oLock.LockToRecords = new LockToRecordList();
            oLock.Type = eType;
            oLock.UserID = UserID;
            oLock.UserName = UserName;
            // Add first ID.
            oLock.LockToRecords.Add(new LockToRecord() { Order = 1, RecordID = RecordID});
            return oLock;
        }

        /// <summary>
        /// Generic lock creator for locks that only deal with a Guid ID per lock.
        /// </summary>
        /// <param name="eType">Type of lock.</param>
        /// <param name="RecordGuid">GUID of the record being locked</param>
        /// <param name="UserID">ID of the user.</param>
        /// <param name="UserName">Name of the user.</param>
        /// <returns>Newly-created Lock object.</returns>
        private static Lock CreateLock(LockTypes eType, Guid RecordGuid, Guid UserID, String UserName)
        {
            // RecordID stays -1 on this Guid-keyed record, and DelimitatedString will show it as
            // "-1".
            Lock oLock = new Lock();
            oLock.LockToRecords = new LockToRecordList();
            oLock.Type = eType;
            oLock.UserID = UserID;
            oLock.UserName = UserName;
            // Add first ID.
            oLock.LockToRecords.Add(new LockToRecord() { Order = 1, RecordGuid = RecordGuid });
            return oLock;
        }

        /// <summary>
        /// Generic lock creator for locks that only deal with a list of IDs per lock.
        /// </summary>
        /// <param name="eType">Type of lock.</param>
        /// <param name="RecordIDs">IDs of the records being locked.</param>
        /// <param name="UserID">ID of the user.</param>
        /// <param name="UserName">Name of the user.</param>
        /// <returns>Newly-created Lock object.</returns>
        private static Lock CreateLock(LockTypes eType, List<int> RecordIDs, Guid UserID, String UserName)
        {
            // Returns null instead of an empty lock, so callers must check before using the
            // result.
            if ((RecordIDs == null) || (RecordIDs.Count == 0))
                return null;

            Lock oLock = null;

            // Create the object.
            oLock = new Lock();
            oLock.LockToRecords = new LockToRecordList();
            oLock.Type = eType;
            oLock.UserID = UserID;
            oLock.UserName = UserName;

            // Start adding records to the lock.
            for (int iIndex = 0; iIndex < RecordIDs.Count; iIndex++)
            {
                // Order is 1-based and follows the list order, so IDs {7, 3} become Order 1 for 7
                // and Order 2 for 3.
                oLock.LockToRecords.Add(new LockToRecord() { Order = iIndex + 1, RecordID = RecordIDs[iIndex] });
            }

            return oLock;
        }
        #endregion
    }
}
