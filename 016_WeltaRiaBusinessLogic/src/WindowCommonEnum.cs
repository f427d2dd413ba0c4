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
        ResetAppliedImage,
        // Named by the older DEC controls (243).
        AllWS = 11,
        ConnectionPoints = 12,
        GrilleQuestion = 13,
        ResetApplyImage = 14
    }
}
