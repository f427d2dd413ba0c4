using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Parameters for finding the best tiered promotion for one brand; the hook fills
	/// Results.BestTieredPromotion.
	/// </summary>
	public class GetBestTieredPromotionParameters : BaseQuoteProgrammingPointParams
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="brandID">Brand ID for the Customer Promotion</param>
		public GetBestTieredPromotionParameters(clsApplicationObject appObject, clsQuotation quote, int brandID, BrandTotal brandTotal) : this(appObject, quote, brandID, brandTotal, null)
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="brandID">Brand ID for the Customer Promotion</param>
		public GetBestTieredPromotionParameters(clsApplicationObject appObject, clsQuotation quote, int brandID, BrandTotal brandTotal, LineItemMasterList lineItemMasterList) : base(appObject, quote)
		{
			BrandID = brandID;
			// With no brand total given, it is looked up from the quote's brand totals; if the
			// brand has none, CurrentBrandTotal stays null.
			if (brandTotal == null)
			{
				// A null quote throws here when brandTotal is also null.
				BrandTotalList brandTotalsList = quote.GetBrandTotals();
				if (brandTotalsList.ContainsKey(brandID))
					CurrentBrandTotal = brandTotalsList[brandID];
			}
			else
				CurrentBrandTotal = brandTotal;

			LineItemMasters = lineItemMasterList;
			// Results is always created, so hooks can set BestTieredPromotion without a null
			// check.
			Results = new GetBestTieredPromotionResults();
		}

		/// <summary>
		/// Brand ID of the selected LineItemMaster
		/// </summary>
		public int BrandID { get; set; }

		/// <summary>
		/// In/Out Get or Set the Brand Total for calculating the tiered disount
		/// </summary>
		public BrandTotal CurrentBrandTotal { get; set; }

		/// <summary>
		/// In/Out Get or Set the Results of calculating the tiered disount
		/// </summary>
		public GetBestTieredPromotionResults Results { get; set; }

		/// <summary>
		/// In/Out Get or Set the Line Item Masters to calculate the tiered discount.
		/// </summary>
		public LineItemMasterList LineItemMasters { get; set; }
	}

	/// <summary>
	/// Holds the tiered promotion chosen by the hook; it is null until one is found.
	/// </summary>
	public class GetBestTieredPromotionResults
	{
		/// <summary>
		/// In/Out Get or Set the Best Tiered Promotion for calculating the tiered discount
		/// </summary>
		public CustomerPriceItem BestTieredPromotion { get; set; }

		// Default Constructor for serializing
		public GetBestTieredPromotionResults()
		{
			BestTieredPromotion = null;
		}
	}
}
