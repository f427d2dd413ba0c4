/*
 * Bundles the application object and quote, handed to the base constructor, with a line-item
 * sequence that the class keeps by reference and exposes read-write.
 */
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class AfterApplyGlobalChangesLineItemInfoInfo : BaseQuoteProgrammingPointParams
    {
        private IEnumerable<clsLineItem> m_oLineItems;

        public AfterApplyGlobalChangesLineItemInfoInfo(ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote,
            IEnumerable<clsLineItem> lineItems)
            : base(appObject, quote)
        {
            // The sequence is stored as given, not copied or enumerated, and null is accepted.
            m_oLineItems = lineItems;
        }

        public IEnumerable<clsLineItem> LineItems
        {
            get { return m_oLineItems; }
            set { m_oLineItems = value; }
        }
    }
}
