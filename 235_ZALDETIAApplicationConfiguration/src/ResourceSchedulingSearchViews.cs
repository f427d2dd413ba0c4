using System;

namespace ZALDETIA.ApplicationConfiguration
{
    /// <summary>
    /// The list of available Search Views for the Resource Scheduling Search Window
    /// </summary>
    [Flags]
    public enum ResourceSchedulingSearchViews
    {
        /// <summary>
        /// Standard | Confirmation gives 3, which selects both views; 0 selects none.
        /// </summary>
        None = 0,
        Standard = 1,
        Confirmation = 2
    }
}
