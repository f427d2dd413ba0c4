/// <summary>
/// Reasons tied to a local download message; ManualQuoteDownload stands apart at 101.
/// </summary>
public enum ReasonForLocalDownloadMessage
{
    None = 0,
    Contract = 1,
    Pending = 2,
    PendingChangeOrder = 3,
    QuoteShell = 4,
    ManualQuoteDownload = 101
}
