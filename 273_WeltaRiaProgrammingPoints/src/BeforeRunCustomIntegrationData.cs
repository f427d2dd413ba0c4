/*
 * Quote-level parameter object that records the quote's dirty status, the number of open quotes
 * and a parent form. It also offers slots that code receiving it can fill: a business-logic
 * object, a quote copy and a refresh-lines flag.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class BeforeRunCustomIntegrationData : BaseQuoteProgrammingPointParams
    {
        public BeforeRunCustomIntegrationData(
            ZALDETIA.CommonLibrary.Quotation.clsQuotation quote,
            ZALDETIA.ApplicationObject.clsApplicationObject appObject,
            DirtyStatus quoteDirtyStatus,
            int numberOfOpenQuote,
            System.Windows.Forms.Form parentForm)
            : base(appObject, quote)
        {
            QuoteDirtyStatus = quoteDirtyStatus;
            NumberOfOpenQuote = numberOfOpenQuote;
            RefreshLines = false;
            ParentForm = parentForm;
        }
        
        public int NumberOfOpenQuote { get; set; }
        public DirtyStatus QuoteDirtyStatus { get; set; }
        /// <summary>
        /// QuoteBusinessLogic and QuoteCopy are not set in the constructor, so they stay null until
        /// assigned.
        /// </summary>
        public object QuoteBusinessLogic { get; set; }
        public clsQuotation QuoteCopy { get; set; }
        public bool RefreshLines { get; set; }
        public System.Windows.Forms.Form ParentForm { get; set; }
    }
}
