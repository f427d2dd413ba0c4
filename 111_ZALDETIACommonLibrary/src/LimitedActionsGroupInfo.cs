using WeltaRia.WebCommon;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Contains the results of a LimitedActionsList row based on the list and name of our dictionary.  Details the associated
    /// name of the group and all of the statuses associated with the group name.
    /// </summary>
    public class LimitedActionsGroupInfo
    {
        #region CTOR


        /// <summary>
        /// The list starts empty and never null, so callers can add statuses straight away.
        /// </summary>
        public LimitedActionsGroupInfo()
        {
            this.Name = string.Empty;
            this.AssociatedSecurity = string.Empty;
            this.StatusInfoList = new List<LimitedActionsStatusInfo>();
        }

        #endregion CTOR

        #region Properties

        /// <summary>
        /// The group name.  We need a group name in order to be able to translate the name here.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// The associated security, for example AWT_ORDER_STATUS
        /// </summary>
        public string AssociatedSecurity { get; set; }

       /// <summary>
       /// The status info class has the data needed for 
       /// each limited actions status
       /// </summary>
        public List<LimitedActionsStatusInfo> StatusInfoList { get; set; }

        #endregion Properties

    }
}
