using System;
using System.Linq;

namespace ZALDETIA.TELDATORCore
{
    /// <summary>
    /// Class represents an object which may be deep cloned.
    /// </summary>
    public interface IDeepClonable
    {
        /// <summary>
        /// Deep clones the object.  The cloned object is a completely different
        /// instance from its target elements.
        /// </summary>
        /// <returns>Cloned object.</returns>
        Object DeepClone();
    }
}
