using System;
using System.Data.SqlClient;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.InternalRequisition
{
    #region Internal Requisition Types

    /// <summary>
    /// Internal requisition filter types.
    /// </summary>
    public enum FilterType
    {
        /// <summary>
        /// Internal Status.
        /// </summary>
        InternalStatus = 0,

        /// <summary>
        /// Part Type (i.e. White, Leaf, Special Order).
        /// </summary>
        PartType = 1,

        /// <summary>
        /// Creation Date.
        /// </summary>
        CreationDate = 2,

        /// <summary>
        /// Part Number.
        /// </summary>
        PartNumber = 3,

        /// <summary>
        /// Vendor.
        /// </summary>
        Vendor = 4
    }

    #endregion

}
