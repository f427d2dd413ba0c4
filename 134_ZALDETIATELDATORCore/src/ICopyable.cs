using System;

namespace ZALDETIA.TELDATORCore
{
    /// <summary>
    /// Class represents an object capable of being shallow copied.
    /// </summary>
    public interface ICopyable
    {
        /// <summary>
        /// Copier.
        /// </summary>
        /// <param name="SourceObject">Object source.</param>
        void Copy(Object SourceObject);
    }
}
