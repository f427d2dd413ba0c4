namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Window Set Question Enum
    /// </summary>
    public enum WindowSetQuestionEnum
    {

        /// <summary>
        /// Values run from 0 through 13, with EndY as 13.
        /// </summary>
        Dimension = 0,
        Facing,
        Sizing,
        StatusStandard,
        ApplyStandard,
        TipToTip,
        TipToTipDimension,
        StartX,
        StartXOverRide,
        StartY,
        StartYOverRide,
        TipToTipDisplayOnly,
        EndX,
        EndY,
        // Named by the configurator's screens (132): the tip-to-tip entries and the component dimensions.
        TTCleanDimension = 35,
        TTDirtyDimension = 36,
        TTDirtyDimDisplay = 37,
        ComponentDimensionDisplay = 38,
        ComponentDimensionEntry = 39
    }
}
