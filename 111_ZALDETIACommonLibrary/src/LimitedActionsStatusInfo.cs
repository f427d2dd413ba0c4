using WeltaRia.WebCommon;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Represents an individual row from our database limited action status list.  This may be a line status of an order or a 
    /// quote or an order or quote status itself.
    /// </summary>
    public class LimitedActionsStatusInfo
    {
        #region CTOR

        /// <summary>
        /// The defaults give an unnamed status at level None that allows no action and has an empty
        /// list.
        /// </summary>
        public LimitedActionsStatusInfo()
        {
            this.Name = string.Empty;
            this.StatusLevel = LimitedActionsStatusLevel.None;
            this.AcceptedActionsValue = LimitedActionsAcceptedActions.None;
            this.AcceptedActionsList = new List<LimitedActionsAcceptedActions>();
        }

        #endregion CTOR

        #region Properties

        /// <summary>
        /// The string name of our status
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// The Status Level
        /// </summary>
        public LimitedActionsStatusLevel StatusLevel { get; set; }

        /// <summary>
        /// The Summed value that the client passed up from the database when querying the limited actions table
        /// </summary>
        public LimitedActionsAcceptedActions AcceptedActionsValue{ get; set; }

        /// <summary>
        /// List of accepted actions allowed according to the database for the current status if it matches name status 
        /// and associated security..  Contains more discrete data.
        /// </summary>
        public List<LimitedActionsAcceptedActions> AcceptedActionsList { get; set; }

        #endregion Properties
    }
}
