using ZALDETIA.CustomUIFramework.Properties;
using System;
using System.Windows;
using System.Windows.Forms;

namespace ZALDETIA.CustomUIFramework.Regions
{
    /// <summary>
    /// I primary use this class so that I can prevent spraying the bootstrapper code with catalogs of types.
    /// This way, the user won't have to worry about passing to the bootstrapper an appropriate region which the
    /// framework can process. Thus, allowing us to catch all the different kinds of regions the framework cannot
    /// process.
    /// </summary>
    internal class TargetFrameworkElement
    {
        #region public methods

        /// <summary>
        /// If the param passed in is not FrameworkElement or Control type, then the function throws an Exception.
        /// </summary>
        /// <param name="potentialRegionElement"></param>
        internal static void ValidateObjectTypeOrThrow(object potentialRegionElement)
        {
            // Accepts WPF FrameworkElement and Windows Forms Control, which every registered
            // adapter type derives from. Null fails both checks and throws. Passing here does not
            // guarantee that a mapping exists, so GetMapping can still throw.
            if (potentialRegionElement is FrameworkElement) return;
            if (potentialRegionElement is Control) return;

            throw new Exception(Resources.TargetRegionMustBeFrameworkElementOrControl);
        }

        #endregion
    }
}
