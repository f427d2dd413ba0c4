/*
 * Holds the same three values, 0 to 2, as AfterUpdateMarginParametersTypes, so a cast maps level
 * to level.
 */
namespace WeltaRia.ProgrammingPoints
{
    public enum BeforeUpdateMarginParametersTypes
    {
        Quote = 0,
        LineItemMaster = 1,
        LineItem = 2
    }
} // end namespace
