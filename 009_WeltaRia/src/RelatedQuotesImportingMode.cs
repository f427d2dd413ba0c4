/// <summary>
/// Sets whether related quotes are imported after asking, never, or always.
/// </summary>
public enum RelatedQuotesImportingMode
{
    ASK,
    NEVER,
    ALWAYS
}
