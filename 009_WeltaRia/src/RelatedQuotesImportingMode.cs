/// <summary>
/// Sets whether related quotes are imported after asking, never, or always.
/// </summary>
public enum RelatedQuotesImportingMode
{
    ASK,
    NEVER,
    ALWAYS,
    // Named by Form1 (a stored choice of its own, read beside ASK).
    WITHPROMPT
}
