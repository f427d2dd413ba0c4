/*
 * Bundles the inputs for checking a custom price or markup on one price line: the quote, the line,
 * new markup amount and percent, two mode flags, configuration and data access. Every input is
 * stored once in the constructor and is read-only afterwards. ErrorMessage is the only settable
 * member, starting null.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

namespace WeltaRia.ProgrammingPoints
{
    public class ValidateCustomPricingParameters
    {
        /// <summary>
        /// The two floats and the two bools sit side by side in the signature, so swapping either
        /// pair at a call site still compiles but stores the values in the wrong properties.
        /// </summary>
        public ValidateCustomPricingParameters(clsQuotation quote, IPriceFields line, float markupAmt, float markupPct, bool isMarkup,
            bool isCustomerPrice, clsApplicationConfiguration appConfig, IDataAccess.IDataAccess oDA)
        {
            Quote = quote;
            LineItem = line;
            NewMarkupAmt = markupAmt;
            NewMarkupPct = markupPct;
            IsCustomerPrice = isCustomerPrice;
            IsMarkup = isMarkup;
            AppConfig = appConfig;
            DataAccess = oDA;
        }

        public clsQuotation Quote { get; private set; }

        public IPriceFields LineItem { get; private set; }

        public float NewMarkupAmt { get; private set; }

        public float NewMarkupPct { get; private set; }

        public bool IsCustomerPrice { get; private set; }

        public bool IsMarkup { get; private set; }

        public clsApplicationConfiguration AppConfig { get; private set; }

        public IDataAccess.IDataAccess DataAccess { get; private set; }

        public string ErrorMessage { get; set; }
    }
}
