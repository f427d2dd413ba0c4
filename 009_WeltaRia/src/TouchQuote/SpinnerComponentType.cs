/*
 * Parts of a spinner control, covering date and time fields plus unit and ten.
 */
namespace WeltaRia.TouchQuote
{
    internal enum SpinnerComponentType
    {
        Day,
        Month,
        Year,
        Hour,
        Minute,
        AMPM,
        Unit,
        Ten
    }
}
