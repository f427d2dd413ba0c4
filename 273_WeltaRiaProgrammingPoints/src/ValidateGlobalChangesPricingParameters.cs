/*
 * Bundles the inputs for checking pricing changes applied to many lines at once: the quote, the
 * line list, a markup flag, the PriceChanges, configuration and data access. Each is stored by the
 * constructor and exposed read-only. ErrorMessage is the only settable member, starting null.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using System.Collections.Generic;

namespace WeltaRia.ProgrammingPoints
{
    public class ValidateGlobalChangesPricingParameters
    {
        public ValidateGlobalChangesPricingParameters(clsQuotation oQuote, List<IPriceFields> lines, bool isMarkup,
            PriceChanges changes, clsApplicationConfiguration appConfig, IDataAccess.IDataAccess oDA)
        {
            Quote = oQuote;
            LineItems = lines;
            IsMarkup = isMarkup;
            PricingChanges = changes;
            AppConfig = appConfig;
            DataAccess = oDA;
        }

        public clsQuotation Quote { get; private set; }

        /// <summary>
        /// The list reference itself is fixed after construction, but its contents can still be
        /// changed through it.
        /// </summary>
        public List<IPriceFields> LineItems { get; private set; }

        public bool IsMarkup { get; private set; }

        public PriceChanges PricingChanges { get; private set; }

        public clsApplicationConfiguration AppConfig { get; private set; }

        public IDataAccess.IDataAccess DataAccess { get; private set; }

        public string ErrorMessage { get; set; }
    }
}
