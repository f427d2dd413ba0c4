using System.Collections.Generic;

using ZALDETIA.User;
using System.Windows.Forms;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.CustomizePricingGlobalChangesForm"/> programming point.
    /// </summary>
    public class CustomizePricingGlobalChangesFormParameters
    {
        /// <summary>
        /// User object associated with session.
        /// </summary>
        public clsUser User { get; set; }
        
        /// <summary>
        /// Map for all controls on the form.
        /// </summary>
        public Dictionary<string, ControlProxy> Fields { get; set; }
    }

    /// <summary>
    /// Implementation for control-reference-dependent parameters.
    /// </summary>
    public class ControlProxy
    {
        /// <summary>
        /// Gets or sets whether proxied control must be visible or not.
        /// </summary>
        public bool? Visible { get; set; }
    }
}
