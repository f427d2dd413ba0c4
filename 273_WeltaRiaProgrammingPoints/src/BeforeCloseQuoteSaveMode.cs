/*
 * Five close choices, valued 0 to 4; CancelClose is 0 and so the default.
 */
namespace WeltaRia.ProgrammingPoints
{
    public enum BeforeCloseQuoteSaveMode
    {
        CancelClose,
        DoNotSave,
        ContinueSave,
        ContinueSaveWithoutPrompt,
        SendQuote
    }
}
