namespace WeltaRia.Data
{
    /// <summary>The names of the question and answer fields, as their translation columns name them.</summary>
    internal static class QuestionsAndAnswersXMLInfo
    {
        internal const string DisplayName_ATTRIBUTE_NAME = "DisplayName";
        internal const string StringValue_ELEMENT_NAME = "StringValue";
        internal const string HelpDescription_ELEMENT_NAME = "HelpDescription";
    }
}
