namespace ZALDETIA.CommonLibrary.StockUnits
{
	public class StockUnitIDAndNumber
	{
		public int SKUID { get; set; }
		public string SKUNumber { get; set; }
		public string BrandDisplayName { get; set; }

		public override string ToString()
		{
			// Returns null when SKUNumber is unset, unlike StockUnitDescription which returns an
			// empty string.
			return this.SKUNumber;
		}// end of ToString()
	}// end of class StockUnitIDAndNumber
}
