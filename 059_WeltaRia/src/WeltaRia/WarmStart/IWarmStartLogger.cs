using System;
using System.Diagnostics;

namespace WeltaRia.WarmStart
{
    /// <summary>
    /// Handles logging
    /// </summary>
    internal interface IWarmStartLogger : IDisposable
    {
        /// <summary>
        /// Gets the trace level requirement
        /// </summary>
        TraceLevel Level { get; }

        /// <summary>
        /// logs
        /// </summary>
        void Debug(string message, string category);

        /// <summary>
        /// logs
        /// </summary>
        void Information(string message, string category);

        /// <summary>
        /// logs
        /// </summary>
        void Warning(string message, string category);

        /// <summary>
        /// logs
        /// </summary>
        void Error(string message, string category);
    }
}
