using System;

namespace ZALDETIA.CustomUIFramework.Regions
{
    /// <summary>
    /// Represents the exception thrown when an <see cref="IRegion"/> can't be created.
    /// </summary>
    internal class RegionCreationException : Exception
    {
        public RegionCreationException() { }

        public RegionCreationException(string message, Exception exception) : base(message, exception) { }

        /// <summary>
        /// The message is the inner exception's full text including its stack trace, and
        /// InnerException stays null.
        /// </summary>
        public RegionCreationException(Exception exception) : base(exception.ToString()) { }
    }
}
