using System.Xml;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Parameters for the <see cref="clsProgrammingPointID.FilterBaseQuoteHeaderAvailableData"/> programming point.
    /// </summary>
    public class FilterBaseQuoteHeaderAvailableDataParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets the data for the available header data including order types.
        /// </summary>
        public BaseQuoteHeaderAvailableData AvailableData { get; set; }

        /// <summary>
        /// Gets or sets reference to the quote header data node in the QPE config file, to be processed when filter a specific
        /// header data field such as order types.
        /// </summary>
        /// <remarks>
        /// This member is only set when the source of data is QPE config.
        /// </remarks>
        public XmlNode QuoteHeaderDataNode { get; set; }

        /// <summary>
        /// Constructor to create <see cref="FilterBaseQuoteHeaderAvailableDataParameters"/> programming point parameters using custom data.
        /// by the programming point.
        /// </summary>
        /// <param name="appObject">Configurator's instance of the <see cref="clsApplicationObject"/>.</param>
        /// <param name="quote">Quote to which the data is being filtered.</param>
        public FilterBaseQuoteHeaderAvailableDataParameters(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
        }
    }
}
