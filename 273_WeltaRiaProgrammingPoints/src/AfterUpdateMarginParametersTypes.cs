/*
 * Three levels, numbered 0 to 2: quote, line item master, line item.
 */
namespace WeltaRia.ProgrammingPoints
{
    public enum AfterUpdateMarginParametersTypes
    {
        Quote = 0,
        LineItemMaster = 1,
        LineItem = 2
    }
}
