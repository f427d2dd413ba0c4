#region using Directives

using ZALDETIA.CommonLibrary;

#endregion

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Provides a common interface for reporting the success or failure of an operation
    /// along with a message.
    /// </summary>
    interface IOperationResult
    {
        /// <summary>
        /// If true, the operation succeeded.
        /// </summary>
        bool Success { get; }

        /// <summary>
        /// An associated message.
        /// </summary>
        string Message { get; }
    }
}
