using WeltaRia.WarmStart.Logging;

namespace WeltaRia.WarmStart
{
    /// <summary>
    /// Used to specify the type of logger to use
    /// </summary>
    internal enum WarmStartLoggerTypes
    {
        /// <summary>
        /// Used to specify no logging
        /// </summary>
        None,

        /// <summary>
        /// Used to specify the use of a file to log too
        /// </summary>
        File,

        /// <summary>
        /// Used to use TraceTool
        /// </summary>
        TraceTool,
    }
}
