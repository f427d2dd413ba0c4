using System;
using System.Data.SqlClient;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.ToUser
{
    #region Type Manager Types

    /// <summary>
    /// Item Type.
    /// </summary>
    public enum ItemType
    {
        /// <summary>
        /// User-defined view.
        /// </summary>
        View = 1,

        /// <summary>
        /// User defined schedule.
        /// </summary>
        Schedule = 2,

        /// <summary>
        /// Saved Active Report.
        /// </summary>
        CustomReport = 3,

        /// <summary>
        /// Default system report.
        /// </summary>
        DefaultReport = 4
    }
    #endregion
}
