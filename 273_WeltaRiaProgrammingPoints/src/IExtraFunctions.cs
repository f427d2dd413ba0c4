// IExtraFunctions, used by 009's main window, whose external application button runs "CreateFileFromQuote" on the
// custom programming points when they implement it.
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Functions a custom programming points class may offer beside its programming points.
    /// </summary>
    public interface IExtraFunctions
    {
        /// <summary>Writes a file from the quote; subItem is the configured second parameter, or empty.</summary>
        void CreateFileFromQuote(clsQuotation quote, string subItem, clsApplicationObject appObject);
    }
}
