/*
 * Parameters for a contract adjustment programming point: the quote to adjust, a child quote, a
 * line-item selection setup and a list of hidden line-item IDs. The constructor takes only the
 * application object, so both quotes start null until set.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class ContractAdjustmentInfo : BaseProgrammingPointParams
    {
        private clsQuotation m_oQuoteToAdjust;
        private clsQuotation m_oChildQuote;
        private FormLISelectSetup m_oLISetup;
        private List<Guid> m_lstHiddenLineItemIDs;

        public ContractAdjustmentInfo(clsApplicationObject appObject)
            : base(appObject)
        {
            // The selection setup and ID list are created here, so they are non-null unless a
            // caller replaces them through their setters.
            m_oLISetup = new FormLISelectSetup();
            m_lstHiddenLineItemIDs = new List<Guid>();
        }

        public clsQuotation QuoteToAdjust
        {
            get { return m_oQuoteToAdjust; }
            set { m_oQuoteToAdjust = value; }
        }

        public clsQuotation ChildQuote
        {
            get { return m_oChildQuote; }
            set { m_oChildQuote = value; }
        }

        public List<Guid> HiddenLineItemIDs
        {
            get { return m_lstHiddenLineItemIDs; }
            set { m_lstHiddenLineItemIDs = value; }
        }

        public FormLISelectSetup LISelectSetup
        {
            get { return m_oLISetup; }
            set { m_oLISetup = value; }
        }
    }
}
