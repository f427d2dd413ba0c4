/*
 * Holds the switches that decide which pricing, tax, freight, labor, deposit and purchase order
 * parts a line item master container shows or lets the user edit. The quote and application object
 * come through the base quote parameters. Every flag starts false, and every string and the
 * ProgrammingPoints reference start null, because the constructor sets nothing.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class LineItemMasterContainerSettings : BaseQuoteProgrammingPointParams
    {
        public LineItemMasterContainerSettings(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
        }

        public bool ShowCustomDealerPrice { get; set; }
        public bool ShowCustomCustomerPrice { get; set; }
        public bool ShowCashDeposit { get; set; }
        public bool ShowDealerPrice { get; set; }
        public bool ShowCalculateCost { get; set; }
        public bool ShowDealerCustomPricing { get; set; }
        public bool EditDealerCustomPricing { get; set; }
        public bool TwoStepUser { get; set; }
        public bool ShowDealerCustomTax { get; set; }
        public bool ShowDealerCustomFreight { get; set; }
        public bool ShowDealerCustomMisc { get; set; }
        public bool ShowPricingTotalsOnLineItemsTab { get; set; }
        public bool EnablePOFunctionality { get; set; }
        public bool QuoteViewAllowed { get; set; }
        public bool POViewAllowed { get; set; }
        public bool POViewAllowedLimited { get; set; }
        public bool ShowPOViewAdmin { get; set; }
        public bool ShowPOViewImmediate { get; set; }
        /// <summary>
        /// These three strings name an assembly, a class and a path for a purchase order control;
        /// they start null and nothing here checks them.
        /// </summary>
        public string POControlAssemblyName { get; set; }
        public string POControlClassName { get; set; }
        public string POControlAssemblyPath { get; set; }
        public AProgrammingPoints ProgrammingPoints { get; set; }
        public bool ShowCustomerCustomTax { get; set; }
        public bool ShowCustomerCustomFreight { get; set; }
        public bool ShowCustomerCustomLabor { get; set; }
    }
}
