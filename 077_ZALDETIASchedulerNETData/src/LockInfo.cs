using System;

namespace ZALDETIA.SchedulerNET.Data
{
    /// <summary>Lock information</summary>
    public class LockInfo
    {
        /// <summary>Lock ID</summary>
        public string LockID;

        /// <summary>Host name</summary>
        public string HostName;

        /// <summary>Host IP address</summary>
        public string HostIP;

        /// <summary>User ID</summary>
        public string UserID;

        /// <summary>Lock date and time</summary>
        public DateTime LockTime;

        /// <summary>Existing Lock ID</summary>
        public string ExistingLockID;
    }
}
