/*
 * Lists the three row kinds the grid distinguishes: plain data rows, summary rows and group header
 * rows.
 */
namespace DorroTo.GroupGrid
{
    public  enum GroupGridRowType
    {
        Data,
        Summary,
        Group
    };
}
