/*
 * Quote-level parameter object with one extra flag, CloseApplication, which starts false because
 * the constructor never sets it, so it stays false unless code receiving the object assigns it.
 */
namespace WeltaRia.ProgrammingPoints
{
    public class AfterQuoteOrderInfo : BaseQuoteProgrammingPointParams
    {
        public AfterQuoteOrderInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
            : base(appObject, quote)
        {
        }

        /// <summary>
        /// 'True' if close application else 'false'
        /// </summary>
        public bool CloseApplication
        {
            get;
            set;
        }
    }
}
