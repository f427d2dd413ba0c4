using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Programming Point wrapper class that has info about best available promotions for a certain quantity and calculated list price
	/// </summary>
	public class CustomerPromotionsInfoParam
	{
		/// <summary>
		/// Customer list price for specified quantity
		/// </summary>
		public double CustomerListPriceExt { get; set; }

		/// <summary>
		/// Calcualted list price (calculated off catalog price times LM Multiplier) for specified quantity
		/// </summary>
		public double CalcListPrice { get; set; }

		/// <summary>
		/// Order tiered promotion (selects the best price of all promotions)
		/// </summary>
		public AppliedCustomerPromotionList Promotions { get; set; }

		/// <summary>
		/// Quantity of the item on a new line
		/// </summary>
		public double Quantity { get; set; }

		/// <summary>
		/// The best tiered customer price.  
		/// </summary>
		public string CustomerPriceExt { get; set; }

		/// <summary>
		/// The best tiered customer price description.
		/// </summary>
		public string PromotionDescription { get; set; }
	}
}
