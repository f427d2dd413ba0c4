namespace WeltaRia.BusinessLogic
{
    public enum WideType
    {
        /// <summary>
        /// Match is 0 and so is the default.
        /// </summary>
        Match,
        Custom,
        OneWide,
        // 165's StackingRules names them.
        One_Wide = OneWide,
        Inline = Match
    }
}
