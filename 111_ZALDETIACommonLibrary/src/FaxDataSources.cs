// FaxDataSources: where a fax queue entry's data comes from; stored as its integer.
namespace ZALDETIA.CommonLibrary
{
    public enum FaxDataSources
    {
        Outbound = 0,
        Quotation = 1,
        /// <summary>The document is the queue row's own FaxData (104's shipping ETA e-mail and fax).</summary>
        Database = 2
    }
}
