/*
 * Image kinds a grid cell can show, with None as the default zero.
 */
namespace WeltaRia.TouchQuote
{
    internal enum GridCellImageType
    {
        None,
        Unbuilt,
        NeedsAttention,
        Configured,
        Hidden
    }
}
