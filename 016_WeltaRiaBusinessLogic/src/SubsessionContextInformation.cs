using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Collections.Generic;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// This stores a persisted version of the current object that is being configured
    /// so that we can subconfigure small pieces and reattach them.
    /// </summary>
    public class SubsessionContextInformation
    {
        /// <summary>
        /// The next line item master to be configured.  This is effectively the resultant of the last line item master that fired the subconfigruaiton session.
        /// 
        /// Note, this doesn't have the correct binding or unit specification.  Need to pass it back in to the launch configuration session.
        /// </summary>
        public clsLineItemMaster NextLIM { get; set; }

        /// <summary>
        /// Contains subset of information prior to the subconfiguration.
        /// </summary>
        public ProductTreeInfo MainConfiguratorFullProductTree;

        /// <summary>
        /// Used as the next product tree for stacking/mulling.
        /// </summary>
        public ProductTreeInfo ProductTreeForStackingOrMulling;

        /// <summary>
        /// A list of windowsets that were selected leading into the stacking/mulling process
        /// </summary>
        public List<Guid> SelectedUnits;

        /// <summary>
        /// Store the current index position of the edited lim with respect to its wrapping.
        /// </summary>
        public int WrappingIndex;

        /// <summary>
        /// Not documented here; it is kept separately from OriginalContext, which is the context
        /// restored on exit.
        /// </summary>
        public ConfigurationSessionContexts MainConfiguratorContext { get; set; }
        
        /// <summary>
        /// The context to return to when exiting a subconfiguration.
        /// </summary>
        public ConfigurationSessionContexts OriginalContext { get; set; }
        
    }
}
