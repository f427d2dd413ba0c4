namespace WeltaRia.BusinessLogic
{
    public enum WindowGroupQuestionEnum
    {
        /// <summary>
        /// Dimension is 0. The order matters if these values are stored or compared as ints.
        /// </summary>
        Dimension,
        Sizing,
        TipToTip,
        TipToTipDisplayOnly,
        TipToTipDimension//Display only for the 2nd window in the window group, dimension for all others
    }
}
