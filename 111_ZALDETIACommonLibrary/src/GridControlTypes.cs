/*
 * Two enums, grid control kinds and grid copy-paste operations, numbered from zero.
 */
namespace ZALDETIA.CommonLibrary
{
    public enum GridControlTypes
    {
        DataGridView,
        iGrid
    }

    public enum GridCopyPasteFunctionTypes
    {
        Copy,
        Paste,
        InsertCopiedRows
    }
}
