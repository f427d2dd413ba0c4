/*
 * Carries a source quote and the quote produced from it to handlers, together with two flags about
 * overridden prices. It uses the plain base that takes only the application object, so both quotes
 * are held in this class.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterQuoteCopyOrAlternateInfo : BaseProgrammingPointParams
    {
        private clsQuotation m_oSelectedQuote, m_oNewQuote;
        private bool m_bKeptOverriddenPrices;

        /// <summary>
        /// The four-argument form delegates to the five-argument one with the customer-price flag
        /// set to false, so callers that omit it get false.
        /// </summary>
        public AfterQuoteCopyOrAlternateInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, 
            clsQuotation selectedQuote, clsQuotation newQuote, bool keptOverriddenPrices)
            :this(appObject, selectedQuote, newQuote, keptOverriddenPrices, false)        
        {
        }
        public AfterQuoteCopyOrAlternateInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject,
            clsQuotation selectedQuote, clsQuotation newQuote, bool keptOverriddenPrices, bool keepOverriddenCustomerPrices)
            : base(appObject)
        {
            m_oSelectedQuote = selectedQuote;
            m_oNewQuote = newQuote;
            m_bKeptOverriddenPrices = keptOverriddenPrices;
            // This flag is an auto-property while the others use backing fields, and both behave
            // the same to callers.
            this.KeepOverriddenCustomerPrices = keepOverriddenCustomerPrices;
        }

        public clsQuotation SelectedQuote
        {
            get { return m_oSelectedQuote; }
            set { m_oSelectedQuote = value; }
        }
        public clsQuotation NewQuote
        {
            get { return m_oNewQuote; }
            set { m_oNewQuote = value; }
        }
        public bool KeptOverriddenPrices
        {
            get { return m_bKeptOverriddenPrices; }
            set { m_bKeptOverriddenPrices = value; }
        }
        /// <summary>
        /// Allows the handler to know if the overriden customer  prices were kept during a copy or alternate PK
        /// </summary>
        public bool KeepOverriddenCustomerPrices { get; set; }
    }
}
