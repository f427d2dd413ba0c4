/*
 * Mutable holder for the data attached to one project tree node: its node type and Guid, quote
 * error, flags, status and number, child quote type, read-only and credits/returns switches,
 * folder kind, an arbitrary tag and limited quote info. Each property simply reads or writes its
 * value with no checks, so callers can change any of them after construction, and nothing here
 * keeps them consistent with one another.
 */
using System;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.IDataAccess;

namespace WeltaRia
{
    public class ProjectControlNodeStruct {
        private ZALDETIAProjectTreeNodeType easiNodeType;
        private Guid gID;
        private QuoteErrors quoteError;
        private QuoteFlags quoteFlag;
        private QuoteStatus quoteStatus;
        private string quoteNumber;
        private ChildQuoteTypes eChildType;
        private Boolean bAllowCreditsReturns;
        private Boolean bReadOnly;
        private global::ReasonForLocalDownloadMessage m_oStaticFolderType;
        private Object m_oTag;
        private QuoteLimitedInfo m_oQuoteLimitedInfo;

        /// <summary>
        /// Leaves every field at its type default: null for strings and object references,
        /// Guid.Empty, false, and the zero value of each enum.
        /// </summary>
        public ProjectControlNodeStruct() { }

        /// <summary>
        /// Copies the six arguments into their fields unchanged; child type, read-only,
        /// credits/returns, tag and limited info keep their defaults.
        /// </summary>
        public ProjectControlNodeStruct
            (ZALDETIAProjectTreeNodeType nt, Guid id, QuoteErrors qe, QuoteFlags qf, QuoteStatus qs, string qn)
        {
            easiNodeType = nt;
            gID = id;
            quoteError = qe;
            quoteFlag = qf;
            quoteStatus = qs;
            quoteNumber = qn;
            // Only this constructor sets the folder type to None; the parameterless one leaves it
            // at the enum's zero value.
            m_oStaticFolderType = global::ReasonForLocalDownloadMessage.None;
        }

        public ZALDETIAProjectTreeNodeType eZALDETIANodeType {
            get { return easiNodeType; }
            set { easiNodeType = value; }
        }

        public Guid ID {
            get { return gID; }
            set { gID = value; }
        }

        public QuoteErrors QuoteError {
            get { return quoteError; }
            set { quoteError = value; }
        }

        public QuoteFlags QuoteFlag {
            get { return quoteFlag; }
            set { quoteFlag = value; }
        }

        public QuoteStatus Status {
            get { return quoteStatus; }
            set { quoteStatus = value; }
        }

        /// <summary>
        /// Auto-property that neither constructor assigns, so it starts at the enum's zero value.
        /// </summary>
        public ScheduledStatus ManufacturingStatus { get; set; }

        public string QuoteNumber {
            get { return quoteNumber; }
            set { quoteNumber = value; }
        }

        public Boolean ReadOnly {
            get { return bReadOnly; }
            set { bReadOnly = value; }
        }

        public ChildQuoteTypes ChildType {
            get { return eChildType; }
            set { eChildType = value; }
        }

        public Boolean AllowCreditsReturns {
            get { return bAllowCreditsReturns; }
            set { bAllowCreditsReturns = value; }
        }

        public global::ReasonForLocalDownloadMessage StaticProjectFolderType {
            get { return m_oStaticFolderType; }
            set { m_oStaticFolderType = value; }
        }

        /// <summary>
        /// Holds any object the caller attaches; this class never reads it.
        /// </summary>
        public Object Tag {
            get { return m_oTag; }
            set { m_oTag = value; }
        }

        public QuoteLimitedInfo QuoteLimitedInfo {
            get { return m_oQuoteLimitedInfo; }
            set { m_oQuoteLimitedInfo = value; }
        }

        /// <summary>
        /// Neither constructor sets it, so it stays null until assigned.
        /// </summary>
        public string ErrorMessage { get; set; }
    }
}
