namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Used by the "LineItemViewSettingChanged" programming point
    /// </summary>
    public enum LineItemViewSetting
    {
        /// <summary>
        /// Standard is zero and therefore the default view.
        /// </summary>
        Standard = 0,
        PurchaseView = 1
    }
}
