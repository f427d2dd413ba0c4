/*
 * Quote-level parameter object that adds a report name. The name is stored as passed without
 * checks, so a null or empty name reaches the receiver unchanged, and the setter can overwrite it.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class QuoteVerificationReportInfo : BaseQuoteProgrammingPointParams
    {
        private string m_sReportName;

        public QuoteVerificationReportInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, string reportName)
            : base (appObject, quote)
        {
            m_sReportName = reportName;
        }
        public string ReportName 
        {
            get { return m_sReportName; }
            set { m_sReportName = value; }
        }
    }
}
