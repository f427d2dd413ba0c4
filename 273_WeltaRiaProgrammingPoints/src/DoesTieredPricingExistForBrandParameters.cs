using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Checks for tiered pricing while a quote is loading, so it carries no application object.
	/// </summary>
	public class DoesTieredPricingExistForBrandParameters
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="quote">Quote</param>
		/// <param name="brandID">Brand ID for the Customer Promotion at the time that we are loading the Quote</param>
		public DoesTieredPricingExistForBrandParameters(clsQuotation quote, int brandID)
		{
			Quote = quote;
			BrandID = brandID;
		}

		/// <summary>
		/// Quote Info
		/// </summary>
		public clsQuotation Quote { get; set; }

		/// <summary>
		/// Brand ID for the Customer Promotion at the time that we are loading the Quote
		/// </summary>
		public int BrandID { get; set; }
	}
}
