/*
 * Holds the settings for one report in a batch print run: its ID, definition, name, record set
 * pattern, options, schedule ID, print header and loaded report wrapper. The quote subclass adds
 * the quotation and a file path for that report. It can be built from a base instance by copying
 * each setting across. Assigning the report wrapper also copies the wrapper's layout type and
 * script references into this object.
 */
using System.Collections.Generic;

namespace ZALDETIA.CenterpointUI
{
    public class BatchPrintingReportInfo
    {
        private string m_sReportID;
        private string m_sReportDefinition;
        private string m_sReportName;
        private string m_sRecordSetPattern;
        private CommonLibrary.ReportOptions m_oAvailableReportOptions;
        private int m_sScheduleID;

        private ActiveReports.ActiveReportWrapper m_oReport;

        private CommonLibrary.QuotePrintHeader m_PrintHeader;

        public BatchPrintingReportInfo()
        {}

        public string ReportID
        {
            get
            { return m_sReportID; }

            set
            { this.m_sReportID = value; }
        }

        public string ReportDefinition
        {
            get
            { return m_sReportDefinition; }

            set
            { m_sReportDefinition = value; }
        }

        public string ReportName
        {
            get
            { return m_sReportName; }

            set
            { m_sReportName = value; }
        }

        public CommonLibrary.ReportOptions AvailableReportOptions
        {
            get
            { return m_oAvailableReportOptions; }

            set
            { m_oAvailableReportOptions = value; }
        }

        public string RecordSetPattern
        {
            get
            { return m_sRecordSetPattern; }

            set
            { m_sRecordSetPattern = value; }
        }

        public int ScheduleID
        {
            get
            { return m_sScheduleID; }

            set
            { m_sScheduleID = value; }
        }

        /// <summary>
        /// The setter keeps LayoutType and ScriptReferences matched to the wrapper whenever a
        /// wrapper is assigned.
        /// </summary>
        public ActiveReports.ActiveReportWrapper ActiveReport
        {
            get { return m_oReport; }
            set {
                m_oReport = value;
                // Assigning null clears the wrapper but leaves the earlier LayoutType and
                // ScriptReferences in place.
                if(value != null)
                {
                    LayoutType = value.LayoutType;
                    ScriptReferences = value.ScriptReferences;
                }
            }
        }


        public CommonLibrary.QuotePrintHeader PrintHeader
        {
            get { return m_PrintHeader; }
            set { m_PrintHeader = value; }
        }

        public CommonLibrary.ActiveReportLayoutType LayoutType { get; set; }

        public List<CommonLibrary.ScriptReference> ScriptReferences { get; set; }
    }

    public class BatchPrintingQuoteReportInfo : BatchPrintingReportInfo
    {

        private CommonLibrary.Quotation.clsQuotation m_oQuote;


        private string m_sFilePath;

        public BatchPrintingQuoteReportInfo(): base()
        { }


        /// <summary>
        /// Copies every setting except PrintHeader, which stays null on the new object.
        /// ScriptReferences and the other objects are shared references, not copies.
        /// </summary>
        public BatchPrintingQuoteReportInfo(BatchPrintingReportInfo BaseInfo)
        {
            this.AvailableReportOptions = BaseInfo.AvailableReportOptions;
            this.RecordSetPattern = BaseInfo.RecordSetPattern;
            this.ReportDefinition = BaseInfo.ReportDefinition;
            this.ReportID = BaseInfo.ReportID;
            this.ReportName = BaseInfo.ReportName;
            this.ScheduleID = BaseInfo.ScheduleID;
            this.LayoutType = BaseInfo.LayoutType;
            // Assigning ActiveReport after LayoutType overwrites LayoutType with the wrapper's
            // value whenever BaseInfo has a wrapper. When BaseInfo has none, the LayoutType copied
            // on the line above is kept.
            this.ActiveReport = BaseInfo.ActiveReport;
            this.ScriptReferences = BaseInfo.ScriptReferences;
        }


        public CommonLibrary.Quotation.clsQuotation Quote
        {
            get
            { return m_oQuote; }

            set
            { this.m_oQuote = value; }
        }


        public string FilePath
        {
            get
            { return m_sFilePath; }

            set
            { m_sFilePath = value; }
        }
    }
}
