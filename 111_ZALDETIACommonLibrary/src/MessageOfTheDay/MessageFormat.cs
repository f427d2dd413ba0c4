namespace ZALDETIA.CommonLibrary.MessageOfTheDay
{
    /// <summary>
    /// Text is 0 and so the default.
    /// </summary>
    public enum MessageFormat { Text, RichText }
}
