namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// The result of performing a quickcode based off the format of the quick code.
    /// </summary>
    public enum PerformQuickCodeResult
    {
        /// <summary>
        /// OK is 0. InvalidQuickCode and NormalQuickCode tell apart what format was found.
        /// </summary>
        OK,
        InvalidQuickCode,
        NormalQuickCode
    }
}
