/*
 * Describes a change to a line item's cancelled status, holding the current quote, a parent quote,
 * the affected line master and the new status. Only the application object is a constructor
 * argument; the rest start null and are set afterwards.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class SetLineItemCancelledStatusInfo : BaseProgrammingPointParams
    {
        public SetLineItemCancelledStatusInfo(clsApplicationObject appObject)
            : base(appObject)
        {
            CurrentQuote = null;
            ParentQuote = null;
            AffectedLineItemMaster = null;
            // False (not canceled) is the default status until the caller sets a different one.
            NewCancelledStatus = CanceledStatus.False;
        }

        public clsQuotation CurrentQuote { get; set; }
        public clsQuotation ParentQuote { get; set; }
        public clsLineItemMaster AffectedLineItemMaster { get; set; }
        public CanceledStatus NewCancelledStatus { get; set; }
    }
}
