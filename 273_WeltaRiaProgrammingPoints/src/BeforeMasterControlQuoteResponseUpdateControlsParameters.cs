/*
 * Pairs a parameter type that only hands the application object and quote to its base with a
 * result type of eleven text values; any result a handler leaves unset stays null.
 */
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;


namespace WeltaRia.ProgrammingPoints
{
    public class BeforeMasterControlQuoteResponseUpdateControlsParameters : BaseQuoteProgrammingPointParams
    {
        public BeforeMasterControlQuoteResponseUpdateControlsParameters(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote)
        { }
    }

    public class BeforeMasterControlQuoteResponseUpdateControlsResults
    {
        /// <summary>
        /// Dates and counts are held as strings too, so a handler supplies already formatted text.
        /// </summary>
        public string QuoteStatus { get; set; }
        public string ContractDate { get; set; }
        public string BookDate { get; set; }
        public string EarliestLRD { get; set; }
        public string NumberOfRevisions { get; set; }
        public string NumberOfChangeOrders { get; set; }
        public string IntegrationFlag { get; set; }
        public string POStatus { get; set; }
        public string NumberOfOrders { get; set; }
        public string FirstOrderDate { get; set; }
        public string LatestOrderDate { get; set; }
    }
}
