namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Used to specify the moving types of auto stacking checks for each storey
    /// </summary>
    public enum StackingValidation
    {
        /// <summary>
        /// The members are ordered by rising severity.
        /// </summary>
        OK,
        SoftError,
        HardError,
        // 165's CtrlChooseMullingSite names them.
        WithoutErrors = OK,
        WithMullSiteWarning = SoftError,
        WithErrors = HardError
    }
}
