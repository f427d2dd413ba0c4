/*
 * The four contexts in which a quote is edited, from new to starter quote.
 */
namespace WeltaRia.TouchQuote
{
    internal enum EditQuoteContext { NewQuote, EditQuote, CopyQuote, StarterQuote }
}
