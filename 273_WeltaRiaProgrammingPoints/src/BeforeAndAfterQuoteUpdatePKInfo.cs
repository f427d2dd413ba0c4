using System.Linq;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Passed before and after price keys are updated; ForCopyOrAlternate tells which constructor
    /// built it.
    /// </summary>
    public class BeforeAndAfterQuoteUpdatePKInfo : BaseProgrammingPointParams
    {
        //constructor for CheckAndUpdatePriceKeys after all lines are checked and updated
        public BeforeAndAfterQuoteUpdatePKInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, bool? keepOverriddenPrices)
            : base(appObject)
        {
            // OriginalQuote stays null on this path, and KeepOverriddenPrices may be null.
            Quote = quote;
            KeepOverriddenPrices = keepOverriddenPrices;
            // UpdateQuoteHeader is not set here and starts false.
            ForCopyOrAlternate = false;
        }

        //constructor for CopyQuoteForm.GetPriceKeys after running CheckAndUpdatePriceKeys
        public BeforeAndAfterQuoteUpdatePKInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.CommonLibrary.Quotation.clsQuotation originalQuote, bool keepOverriddenPrices, bool updateQuoteHeader)
            : base(appObject)
        {
            Quote = quote;
            OriginalQuote = originalQuote;
            // On the copy path KeepOverriddenPrices always has a value.
            KeepOverriddenPrices = new bool?(keepOverriddenPrices);
            ForCopyOrAlternate = true;
            UpdateQuoteHeader = updateQuoteHeader;
        }

        /// <summary>
        /// Quote that is being updated before and after copy or alternate PK
        /// </summary>
        public clsQuotation Quote { get; private set; }
        
        /// <summary>
        /// Original quote that is being copied or alternated
        /// </summary>
        public clsQuotation OriginalQuote { get; private set; }
        
        /// <summary>
        /// 'true' if keeping changed prices, else 'false'
        /// </summary>
        public bool? KeepOverriddenPrices { get; private set; }
        
        /// <summary>
        /// 'true' if called from 'copy or alternate PK' process,
        /// 'false' is called from the function 'CheckAndUpdatePriceKeys'
        /// </summary>
        public bool ForCopyOrAlternate { get; private set; }

        /// <summary>
        /// Only the copy constructor sets it; otherwise false unless a hook assigns it.
        /// </summary>
        public bool UpdateQuoteHeader { get; set; }
    }
}
