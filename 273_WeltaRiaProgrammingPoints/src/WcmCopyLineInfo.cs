/*
 * Parameters for copying a line master into a destination quote. The constructor sets the
 * destination and the source line and clears BulkPricingUnavailable, while SourceQuoteID and
 * LineItemMasterCopy are left to be set afterwards.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class WcmCopyLineInfo : BaseProgrammingPointParams
   {
       public WcmCopyLineInfo(clsApplicationObject appObject, clsQuotation destinationQuote, clsLineItemMaster sourceLineItemMaster)
           : base(appObject)
       {
           DestinationQuote = destinationQuote;
           SourceLineItemMaster = sourceLineItemMaster;
           BulkPricingUnavailable = false;
       }

       public System.Guid SourceQuoteID { get; set; }
       public clsQuotation DestinationQuote { get; set; }
       public clsLineItemMaster SourceLineItemMaster { get; set; }
       public clsLineItemMaster LineItemMasterCopy { get; set; }


       public bool BulkPricingUnavailable { get; set; }

    }
}
