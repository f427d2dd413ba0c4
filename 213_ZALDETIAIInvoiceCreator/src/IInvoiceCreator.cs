using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using System.IO;

namespace ZALDETIA.IInvoiceCreator
{
    /// <summary>
    /// Interface for InvoiceCreator
    /// </summary>
    public interface IInvoiceCreator
    {
        /// <summary>
        /// Gets or sets whether to close the report window upon execution
        /// </summary>
        bool Silent { get; set; }

        /// <summary>
        /// Gets or sets the printheader specified by the dealer.
        /// </summary>
        QuotePrintHeader DealerPrintHeader { get; set; }

        /// <summary>
        /// Gets or sets the signatures of the signed document.
        /// </summary>
        List<SignedDocumentSignature> Signatures { get; set; }


        /// <summary>
        /// Gets or sets the measurement type override for quote rendering.
        /// </summary>
        ManufacturerMeasurementTypes? DisplayMeasurementTypeOverride { get; set; }

        /// <summary>
        /// Gets or sets the photo downloader class for retrieving photos from the View Photo endpoint. This is optional and is only needed if you would like to package marked photos.
        /// </summary>
        IViewPhotoDownloader ViewPhotoDownloader { get; set; }

        /// <summary>
        /// Packages a quote to the given path
        /// </summary>
        void PackageQuote(string Path, clsQuotation QuoteData, clsUser oUser, IDataAccess.IDataAccess oDA);

        /// <summary>
        /// Packages a quote to the given path using the given configuration
        /// </summary>
        void PackageQuote(string Path, clsQuotation QuoteData, clsUser oUser, IDataAccess.IDataAccess oDA, clsApplicationConfiguration oConfig);

        /// <summary>
        /// Packages a quote to the given path at the given resolution
        /// </summary>
        void PackageQuote(string Path, clsQuotation QuoteData, clsUser oUser, IDataAccess.IDataAccess oDA, int ResWidth, int ResHeight);

        /// <summary>
        /// Packages a quote to the given path using the given configuration and report options
        /// </summary>
        void PackageQuote(string Path, clsQuotation QuoteData, clsUser oUser, IDataAccess.IDataAccess oDA, clsApplicationConfiguration oConfig, ReportOptions AvailableReportOptions);

        /// <summary>
        /// Packages a quote to the given path using the given configuration, report options and application object
        /// </summary>
        void PackageQuote(string Path, clsQuotation QuoteData, clsUser oUser, IDataAccess.IDataAccess oDA, clsApplicationConfiguration oConfig, ReportOptions AvailableReportOptions, clsApplicationObject oAppObject);

        /// <summary>
        /// Packages a quote to the given path at the given resolution using the given report options
        /// </summary>
        void PackageQuote(string Path, clsQuotation QuoteData, clsUser User, IDataAccess.IDataAccess DA, int ResWidth, int ResHeight, ReportOptions AvailableReportOptions);

        /// <summary>
        /// Packages a list of quotes to the given path
        /// </summary>
        void PackageQuotes(string Path, List<clsQuotation> Quotes, clsUser oUser, IDataAccess.IDataAccess oDA);

        /// <summary>
        /// Packages a list of quotes to the given path using the given configuration
        /// </summary>
        void PackageQuotes(string Path, List<clsQuotation> Quotes, clsUser oUser, IDataAccess.IDataAccess oDA, clsApplicationConfiguration oConfig);

        /// <summary>
        /// Packages a list of quotes to the given path at the given resolution
        /// </summary>
        void PackageQuotes(string Path, List<clsQuotation> Quotes, clsUser oUser, IDataAccess.IDataAccess oDA, int ResWidth, int ResHeight);

        /// <summary>
        /// Packages a list of quotes to the given path using the given configuration and report options
        /// </summary>
        void PackageQuotes(string Path, List<clsQuotation> Quotes, clsUser oUser, IDataAccess.IDataAccess oDA, clsApplicationConfiguration oConfig, ReportOptions AvailableReportOptions);

        /// <summary>
        /// Packages a list of quotes to the given path at the given resolution using the given report options
        /// </summary>
        void PackageQuotes(string Path, List<clsQuotation> Quotes, clsUser User, IDataAccess.IDataAccess DA, int ResWidth, int ResHeight, ReportOptions AvailableReportOptions);

        /// <summary>
        /// Packages a list of quotes to the given path using the given configuration, report options and application object
        /// </summary>
        void PackageQuotes(string Path, List<clsQuotation> Quotes, clsUser oUser, IDataAccess.IDataAccess oDA, clsApplicationConfiguration oConfig, ReportOptions AvailableReportOptions, clsApplicationObject oAppObject);
    }
}
