namespace WeltaRia.WarmStart
{
    /// <summary>
    /// Specifies the results of running
    /// </summary>
    internal enum WarmStartResults
    {
        /// <summary>
        /// unknown state
        /// </summary>
        Unknown = -1,

        /// <summary>
        /// Run was success full
        /// </summary>
        Success = 0,

        /// <summary>
        /// Run was successful, but something external to the run may have occured. Example, Rooms don't have a PK DLL and user specified the wrong table
        /// </summary>
        Warning,

        /// <summary>
        /// Some sort of error
        /// </summary>
        Error,
    }
}
