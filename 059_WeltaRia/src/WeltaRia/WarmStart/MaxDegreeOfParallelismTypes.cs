namespace WeltaRia.WarmStart
{
    /// <summary>
    /// Used to determind how to find the maximum degree of parallism
    /// </summary>
    internal enum MaxDegreeOfParallelismTypes
    {
        /// <summary>
        /// Used to specify there is no limit - Windows default
        /// </summary>
        WindowsDefault,

        /// <summary>
        /// Used to specify "# of CPUs" to automatically set to minus one
        /// </summary>
        CoreCountMinus1,

        /// <summary>
        /// Used to specify "# of CPUs" to automatically set to minus two
        /// </summary>
        CoreCountMinus2,

        /// <summary>
        /// Used to specify "# of CPUs" to automatically set to minus a certain amount. This must also have a virtual attribute key of Limit whose value is used to determine the amount subtracted
        /// </summary>
        CoreCountMinusSpecific,

        /// <summary>
        /// Used to specify a specific amount to run with
        /// </summary>
        Specific,
    }
}
