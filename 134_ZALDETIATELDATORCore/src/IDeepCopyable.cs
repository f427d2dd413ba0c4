using System;

namespace ZALDETIA.TELDATORCore
{
    /// <summary>
    /// Class represents a class capable of being deep copied.
    /// </summary>
    public interface IDeepCopyable
    {
        /// <summary>
        /// Deep copier.
        /// </summary>
        /// <param name="SourceObject">Object source.</param>
        void DeepCopy(Object SourceObject);
    }
}
