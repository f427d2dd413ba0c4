namespace WeltaRia
{
    /// <summary>
    /// RunCustomPKFunctionParams
    /// </summary>
    public class RunCustomPKFunctionParams
    {
        #region Public Properties

        /// <summary>
        /// LibraryID
        /// </summary>
        public int LibraryID { get; set; }

        /// <summary>
        /// Function name
        /// </summary>
        public string FunctionName { get; set; }

        /// <summary>
        /// Parameters
        /// </summary>
        public object[] Parameters { get; set; }

        #endregion ctor
        /// <summary>
        /// All members start at their defaults; the caller sets the library, function name and
        /// argument array before the call.
        /// </summary>
        public RunCustomPKFunctionParams()
        {
        }
    }
}
