namespace WeltaRia.Data
{
    /// <summary>The names of the info-link fields, as their columns and translation columns name them.</summary>
    internal static class InfoLinkConfiguration
    {
        internal const string InfoLinkURL_ELEMENT_NAME = "InfoLinkURL";
        internal const string InfoLinkIconURL_ELEMENT_NAME = "InfoLinkIconURL";
        internal const string InfoLinkToolTipMessage_ELEMENT_NAME = "InfoLinkToolTipMessage";
    }
}
