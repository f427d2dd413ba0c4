using System;
using System.Data.SqlClient;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.Modeling
{
    #region Modeling Types

    /// <summary>
    /// Capacity Type.
    /// </summary>
    public enum CapacityType
    {
        /// <summary>
        /// Scheduled capacity.
        /// </summary>
        Scheduled = 0,

        /// <summary>
        /// Selected capacity.
        /// </summary>
        Selected = 1,

        /// <summary>
        /// WIP capacity.
        /// </summary>
        WIP = 2
    }
    #endregion

}
