namespace WeltaRia.Data
{
    internal static class DataHelper
    {
        /// <summary>The text a saved preference names a question or dimension by: its display name.</summary>
        internal static string GetDisplayTextByKeys(Question question) => question.DisplayName;

        internal static string GetDisplayTextByKeys(Dimension dimension) => dimension.DisplayName;
    }
}
