using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Affected lines after a global series change; a hook sets CurrentResult.
    /// </summary>
    public class AfterGlobalSeriesChangesInfo : BaseQuoteProgrammingPointParams
    {
        #region Constructor
        public AfterGlobalSeriesChangesInfo(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
        }
        #region Public Properties
        /// <summary>
        /// List of Item Master IDs affected by global series change.
        /// </summary>
        public List<Guid> AffectedItemMasters { get; set; }

        /// <summary>
        /// Quotation line item master affected by global series change
        /// </summary>
        public clsLineItemMaster AffectedLineItemMaster { get; set; }

        #endregion

        /// <summary>
        /// Current determination
        /// </summary>
        public bool CurrentResult { get; set; }

        #endregion
    }
}
