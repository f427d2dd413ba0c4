using System;

namespace ZALDETIA.IDataAccess
{
    /// <summary>
    /// Denotes the level of logging to occur.
    /// </summary>
    public enum DataAccessLoggingLevel
    {
        /// <summary>
        /// Ordered from most to least detail; the underlying values run 0 for Verbose to 5 for
        /// Fatal.
        /// </summary>
        Verbose,        // Show everything. Debug logging enabled, plus anything else possible.
        Debug,          // Show relatively-detailed information that is useful for debugging issues.
        Information,    // Show things like call method entry/exit.
        Warning,        // Show warnings.
        Error,          // Only show errors.
        Fatal           // Only show fatal errors.
    }

    /// <summary>
    /// Represents a single message to be logged by the WELLERIADataAccessServer.
    /// </summary>
    public class DataAccessLoggingMessage
    {
        /// <summary>
        /// Creates a new instance of the DataAccessLoggingMessage.
        /// </summary>
        /// <param name="level">Logging level.</param>
        /// <param name="message">Message to log.</param>
        public DataAccessLoggingMessage(DataAccessLoggingLevel level, String message)
        {
            // Level and message are fixed at construction, since both properties are get-only.
            Level = level;
            Message = message;
        }

        public String Message { get; }
        public DataAccessLoggingLevel Level { get; }
    }
}
