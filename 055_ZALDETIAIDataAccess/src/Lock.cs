using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ZALDETIA.IDataAccess
{
    /// <summary>
    /// Stores information about WELLERIA and Bridge data that locked and generic functionality to acquire and
    /// release a lock.
    /// </summary>
    public class Lock
    {
        private int m_iID;

        /// <summary>
        /// ID of the lock. If this value changes, it will cause the ID's inside the
        /// LockToRecords property to be updated to match.
        /// </summary>
        public int ID
        {
            get
            {
                return m_iID;
            }

            set
            {
                // Only a real change is pushed down, so setting the same ID does not walk the
                // record list.
                if (!m_iID.Equals(value))
                {
                    m_iID = value;
                    // Keeps every LockToRecord's LockID in step with this lock's ID; with no list
                    // attached only the lock's own field changes.
                    if (LockToRecords != null)
                        LockToRecords.UpdateLockID(m_iID);
                }
            }
        }

        /// <summary>
        /// Type of lock.
        /// </summary>
        public LockTypes Type { get; set; }

        /// <summary>
        /// User ID that locked the data.
        /// </summary>
        public Guid UserID { get; set; }

        /// <summary>
        /// User name of the user that locked the data.
        /// </summary>
        public String UserName { get; set; }

        /// <summary>
        /// Date & time of when the lock was acquired.
        /// </summary>
        public DateTime AcquiredDate { get; set; }

        /// <summary>
        /// List of IDs of the record that are locked via this lock.
        /// </summary>
        public LockToRecordList LockToRecords { get; set; }

        /// <summary>
        /// ID of the rule list associated with the lock
        /// </summary>
        public int RuleListID { get; set; }

        /// <summary>
        /// Constructor for Lock.
        /// </summary>
        public Lock()
            : this(-1, LockTypes.NotSet, Guid.Empty, String.Empty, DateTime.Now, null)
        {
            // Do nothing else.
        }

        /// <summary>
        /// Constructor for Lock.
        /// </summary>
        /// <param name="iID">ID of the lock.</param>
        public Lock(Int32 iID)
            : this(iID, LockTypes.NotSet, Guid.Empty, String.Empty, DateTime.Now, null)
        {
            // Do nothing else.
        }

        /// <summary>
        /// Constructor for Lock.
        /// </summary>
        /// <param name="iID">ID of the lock.</param>
        /// <param name="eType">Type of lock.</param>
        public Lock(Int32 iID, LockTypes eType)
            : this(iID, eType, Guid.Empty, String.Empty, DateTime.Now, null)
        {
            // Do nothing else.
        }

        /// <summary>
        /// Constructor for Lock.
        /// </summary>
        /// <param name="iID">ID of the lock.</param>
        /// <param name="eType">Type of lock.</param>
        /// <param name="gUserID">User ID that locked the data.</param>
        /// <param name="sUserName">User name of the user that locked the data.</param>
        /// <param name="dtAcquiredDate">Date & time of when the lock was acquired.</param>
        public Lock(Int32 iID, LockTypes eType, Guid gUserID, String sUserName, DateTime dtAcquiredDate)
            : this(iID, eType, gUserID, sUserName, dtAcquiredDate, null)
        {
            // Do nothing else.
        }

        /// <summary>
        /// Constructor for Lock.
        /// </summary>
        /// <param name="iID">ID of the lock.</param>
        /// <param name="eType">Type of lock.</param>
        /// <param name="gUserID">User ID that locked the data.</param>
        /// <param name="sUserName">User name of the user that locked the data.</param>
        /// <param name="dtAcquiredDate">Date & time of when the lock was acquired.</param>
        /// <param name="oLockToRecords">List of IDs of the record that are locked via this lock.</param>
        public Lock(Int32 iID, LockTypes eType, Guid gUserID, String sUserName, DateTime dtAcquiredDate,
            LockToRecordList oLockToRecords)
        {
            AcquiredDate = dtAcquiredDate;
            // ID is set before LockToRecords, so the constructor's ID is not copied into the
            // supplied records; only later ID changes reach them.
            ID = iID;
            LockToRecords = oLockToRecords;
            Type = eType;
            UserID = gUserID;
            UserName = sUserName;
            // -1 means no rule list; Clone copies it explicitly because the constructor always
            // resets it.
            RuleListID = -1;
        }

        /// <summary>
        /// Clones the Lock to a new object.
        /// </summary>
        /// <returns></returns>
        public Lock Clone()
        {
            // The record list is deep-copied, so editing the clone's records leaves this lock's
            // records untouched.
            Lock oClonedLock = new Lock();
            oClonedLock.AcquiredDate = this.AcquiredDate;
            // ID is assigned while the clone still has no record list, so the copied records keep
            // their own IDs.
            oClonedLock.ID = this.ID;
            oClonedLock.LockToRecords = this.LockToRecords?.Clone();
            oClonedLock.Type = this.Type;
            oClonedLock.UserID = this.UserID;
            oClonedLock.UserName = this.UserName;
            oClonedLock.RuleListID = this.RuleListID;

            return oClonedLock;
        }

        /// <summary>
        /// Attempts to lock an item and enable or disable controls.
        /// </summary>
        /// <param name="oDataAccess">ADataAccess object to be used.</param>
        /// <param name="Controls">Controls to enable or disable.</param>
        /// <param name="OverrideTopLevelErrorMessage">Error message to override the default error message.</param>
        /// <returns>True means the Lock object was the same.. False means the lock failed.</returns>
        public bool ProcessLock(ARemoteDataAccessSQL oDataAccess, List<Control> Controls, String OverrideTopLevelErrorMessage)
        {
            return ProcessLock(oDataAccess, Controls, OverrideTopLevelErrorMessage, true);
        }

        /// <summary>
        /// Attempts to lock an item and enable or disable controls.
        /// </summary>
        /// <param name="oDataAccess">ADataAccess object to be used.</param>
        /// <param name="Controls">Controls to enable or disable.</param>
        /// <param name="OverrideTopLevelErrorMessage">Error message to override the default error message.</param>
        /// <param name="isPopupMessage">will an error message be displayed if the failure if an error occurs</param>
        /// <returns>True means the Lock object was the same.. False means the lock failed.</returns>
        public bool ProcessLock(ARemoteDataAccessSQL oDataAccess, List<Control> Controls, String OverrideTopLevelErrorMessage, bool isPopupMessage)
        {
            LockResult oLockResult = null;
            Boolean bLockOK = false;


            // Asks the data service to take the lock; a null oDataAccess throws here, unlike
            // ProcessUnLock.
            oLockResult = oDataAccess.AddLock(this);
            // A null result is treated as success and returns before any control is touched or the
            // ID updated.
            if (oLockResult == null)
                return true;

            bLockOK = oLockResult.Succeeded;

            // Controls are enabled on success and disabled on failure, so a screen stays read-only
            // while someone else holds the lock.
            if (Controls != null)
                SetControlEnableState(bLockOK, Controls);

            if (oLockResult.Succeeded)
            {
                // Takes the server-assigned ID, which also updates the IDs in LockToRecords
                // through the ID setter.
                this.ID = oLockResult.ID;
            }
            else
            {
                // Display details of failed lock.
                if (isPopupMessage)
                {
                    oLockResult.DisplayFailureMessage(OverrideTopLevelErrorMessage);
                }
            }

            return bLockOK;
        }

        /// <summary>
        /// Attempts to lock an item and enable or disable controls.
        /// </summary>
        /// <param name="oDataAccess">ACCDataAccess object to be used.</param>
        /// <returns>True means the Lock object was the same.. False means the lock failed.</returns>
        public bool ProcessLock(ARemoteDataAccessSQL oDataAccess)
        {
            // Passes a null message, so the default failure text is shown, and a popup always
            // appears on failure.
            return ProcessLock(oDataAccess, null, null);
        }

        /// <summary>
        /// Attempts to lock an item and enable or disable controls.
        /// </summary>
        /// <param name="oDataAccess">ACCDataAccess object to be used.</param>
        /// <param name="Controls">Controls to enable or disable.</param>
        /// <returns>True means the Lock object was the same.. False means the lock failed.</returns>
        public bool ProcessLock(ARemoteDataAccessSQL oDataAccess, List<Control> Controls)
        {
            return ProcessLock(oDataAccess, Controls, null);
        }

        /// <summary>
        /// Attempts to remove a lock.
        /// </summary>
        /// <param name="oDataAccess">ACCDataAccess object to be used.</param>
        /// <returns>True means the Lock object was successfully unlocked.</returns>
        public bool ProcessUnLock(ARemoteDataAccessSQL oDataAccess)
        {
            // Returns false without contacting the service, matching a failed unlock.
            if (oDataAccess == null)
                return false;

            bool bUnLockOK = oDataAccess.RemoveLock(this);
            return bUnLockOK;
        }

        /// <summary>
        /// Attempts to remove a lock and enable/disable controls.
        /// </summary>
        /// <param name="oDataAccess">ACCDataAccess object to be used.</param>
        /// <param name="Controls">Controls to enable or disable.</param>
        /// <returns>True means the Lock object was successfully unlocked.</returns>
        public bool ProcessUnLock(ARemoteDataAccessSQL oDataAccess, List<Control> Controls)
        {
            if (oDataAccess == null)
                return false;

            bool bUnLockOK = oDataAccess.RemoveLock(this);
            // Controls are re-enabled only on a successful unlock; on failure their state is left
            // as it was.
            if (bUnLockOK)
                SetControlEnableState(true, Controls);

            return bUnLockOK;
        }

        /// <summary>
        /// Enables or disables the controls in the List.
        /// </summary>
        /// <param name="Enabled">True will enable the control, false will disable the control.</param>
        /// <param name="Controls">List of controls</param>
        private void SetControlEnableState(bool Enabled, List<Control> Controls)
        {
            // Null list is a no-op; a null entry inside the list would throw.
            if (Controls == null)
                return;

            foreach (Control oControl in Controls)
            {
                oControl.Enabled = Enabled;
            }
        }
    }
}
