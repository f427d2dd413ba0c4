/*
 * Toolbar buttons with explicit values 0 to 16. WiraButton, listed after ContractBook, gets 17
 * implicitly. Inserting members earlier would shift that implicit value.
 */
namespace WeltaRia.ProgrammingPoints
{
    public enum ToolBarButtonTypesForPP
    {
        SaveQuote = 0,
        LeadTime = 1,
        Certify = 2,
        Order = 3,
        Print = 4,
        Engineering = 5,
        Contract = 6,
        Book = 7,
        CloseQuote = 8,
        SaveQuoteAs = 9,
        SendQuote = 10,
        CopyQuote = 11,
        NewQuote = 12,
        OpenQuote = 13,
        FindQuote = 14,
        CreateAlternate = 15,
        // Named by 009 (Form1).
        ContractBook = 16, WiraButton
    }
}
