using System.Collections.Generic;

using ZALDETIA.User;
using System.Windows.Forms;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.CustomizeManualLineForm"/> programming point.
    /// </summary>
    public class CustomizeManualLineFormParameters
    {
        /// <summary>
        /// User object associated with session.
        /// </summary>
        public clsUser User { get; set; }
        
        /// <summary>
        /// Map for all controls on the form.
        /// </summary>
        public Dictionary<string, Control> Fields { get; set; }
    }
}
