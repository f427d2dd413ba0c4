namespace ZALDETIA.CommonLibrary.MessageOfTheDay
{
    /// <summary>
    /// Text is 0 and so the default.
    /// </summary>
    public enum MessageFormat { Text, RichText,
        // Members the business logic names (appended).
        RTF = 2
}
}
