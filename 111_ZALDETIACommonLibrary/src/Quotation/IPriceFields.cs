using System;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// The shared set of price fields, implemented for both line items and quote summaries. Some
    /// members apply only to line items, as the comments below note.
    /// </summary>
    public interface IPriceFields
    {
        Guid ID { get; }
		bool Discountable { get; set; }

		double ListPrice { get; set; }
		double DealerPrice { get; set; }
		double CustomerPrice { get; set; }
		double MarkupPct { get; set; }
		double MarkupAmt { get; set; }
		double DealerMarkupPct { get; set; }
		double DealerMarkupAmt { get; set; }
		double OriginalDealerPrice { get; set; }
        double OverriddenDealerPrice { get; set; }
        bool ApplyDiscToOverriddenDealerPrice { get; set; }
		double FreightCharge { get; set; }
		float FreightPct { get; set; }
		double LaborBucketAmt { get; set; }
		float LaborBucketPct { get; set; }
		bool LaborTaxable { get; set; }
		bool FreightTaxable { get; set; }
		float TwoStepMarkupPct { get; set; }
		float TwoStepMarkupAmt { get; set; }
		double TwoStepPrice { get; set; }
		/// <summary>
		/// This returns false when no retention percentage is available. In that case the out value
		/// should not be used.
		/// </summary>
		bool GetRetentionPercentage(out float fRetentionPct);
		void SetRetentionPercentage(float fRetentionPct);
		double Tax1 { get; set; }
		double Tax2 { get; set; }
		double Tax3 { get; set; }
		double Tax4 { get; set; }
		bool Tax3Frozen { get; set; }
		bool Tax4Frozen { get; set; }
        bool OverrideDealerPrice { get; set; }
        bool OverrideDealerDiscount { get; set; }
        double DealerFreight { get; set; }
		double DealerHandling { get; set; }
		double DealerMisc { get; set; }
        bool OverrideCustomerPrice { get; set; }
        clsNameValueVisibleList Discounts { get; set; }
		double CustomerExtendedPrice { get; set; }
		double DealerExtendedPrice { get; set; }
		double ManufacturerExtendedPrice { get; set; }
        double ManufacturerExtendedCost { get; set; }
        double TwoStepExtendedPrice { get; set; }
        double ManufacturerPrice { get; set; }
		double ManufacturerCost { get; set; }
		ConfiguratorTypes ConfiguratorType { get; set; }
		float Quantity { get; set; }
		string ProductCode { get; set; }
		bool SpecialOrderUnit { get; set; }
        clsNameValueVisibleList PricingModifiersCustomer { get; set; }
        double CustomerListPrice { get; set; }
		double CustomerListPriceService { get; set; }
		float PriceAdjustmentFactor { get; set; }
		TaxCalculationTypes DealerFreightTaxable { get; set; }
		TaxCalculationTypes DealerHandlingTaxable { get; set; }
		TaxCalculationTypes DealerMiscTaxable { get; set; }
        /// <summary>
        /// This is decimal, while the other amounts are double, so conversions are needed when
        /// mixing them.
        /// </summary>
        decimal TotalSurtaxAmt { get; set; }
        bool ManufacturerPricingLocked { get; set; }
        bool CustomerIsTaxable { get; set; }         //points to the appropriate line item property depending on context
        bool DealerIsTaxable { get; set; }
        bool CustomerTaxableLocked { get; set; }   //points to the appropriate line item property depending on context
        bool DealerTaxableLocked { get; set; }
        UserContexts UserContext { get; set; }
        bool IndependentCustomerPrice { get; set; }  //of note, this hangs out here like Discountable and SpecialOrderUnit, but is ONLY relevant to the Line Item
        int Tax1ClientsTaxCodeID { get; set; } //relevant only to line items, always 0 for quote summary
        int Tax2ClientsTaxCodeID { get; set; } //relevant only to line items, always 0 for quote summary
        int Tax3ClientsTaxCodeID { get; set; } //relevant only to line items, always 0 for quote summary
        int Tax4ClientsTaxCodeID { get; set; } //relevant only to line items, always 0 for quote summary
        bool Invoiceable { get; set; } //relevant only to line items, always false for quote summary
        clsNameValueVisibleList TwoStepCompanyDiscounts { get; set; }
        double OriginalCustomerPrice { get; set; }
        AppliedCustomerPromotionList AppliedCustomerPromotions { get; set; }
    }
}
