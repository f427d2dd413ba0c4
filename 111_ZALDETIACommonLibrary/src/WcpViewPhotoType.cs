/*
 * Kinds of photo used by a view; StockPhoto is the default, 0.
 */
namespace ZALDETIA.CommonLibrary
{
    public enum WcpViewPhotoType
    {
        StockPhoto,
        SourcePhotoFromStockPhoto,
        SourcePhotoFromUserUplaod,
        ViewPhotoWithDrawings,
        MergedHousePhoto
    }
}
