namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Window Common Enum.
    /// </summary>
    public enum WindowCommonEnum
    {
        //Alls start at 1
        /// <summary>
        /// Question = 1.
        /// </summary>
        Question = 1,
        /// <summary>
        /// The members after Question count up from 1, so Dimension is 2 and ResetAppliedImage is
        /// 10.
        /// </summary>
        Dimension,
        ApplyToAll,
        GrilleApp,
        GrilleConnectionPoints,
        GrilleAppQuestion,
        GrillePatternQuestion,
        GrillePattern,
        ApplyImage,
        ResetAppliedImage
    }
}
