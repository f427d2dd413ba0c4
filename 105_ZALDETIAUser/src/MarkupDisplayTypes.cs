namespace ZALDETIA.User
{
    /// <summary>How a user sees markups on prices (clsUser.MarkupDisplayType).</summary>
    public enum MarkupDisplayTypes
    {
        Normal,
        Markup,
        Discount,
        GrossMargin,
        Multiplier,
        Percent,
        PercentOfList,
        Standard,
        // Named by 029's pricing profile grid.
        DEFAULT
    }
}
