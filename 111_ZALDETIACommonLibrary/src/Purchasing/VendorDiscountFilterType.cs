namespace ZALDETIA.CommonLibrary.Purchasing
{
	/// <summary>
	/// Filter type - First level of filtering
	/// </summary>
	public enum VendorDiscountFilterType
	{
		/// <summary>
		/// Its members match LandedCostFilterType in name and order.
		/// </summary>
		Item,
		Range,
		PurchasedPartsGroup
	}

	/// <summary>
	/// Item SubFilter - used for items and idetifies the type of item class
	/// </summary>
	public enum VendorDiscountItemFilterType
	{
		Category,
		Class,
		Group
	}


	/// <summary>
	/// This enum represents how to filter a Vendor discount and the range of a Vendor discount
	/// </summary>
	public enum VendorDiscountRangeFilterMethod
	{
		/// <summary>
		/// This has six members. It has no extra fields, unlike LandedCostRangeFilterMethod.
		/// </summary>
		[System.ComponentModel.Description("Base and Landed Cost")]
		BaseAndLandedCost,
		[System.ComponentModel.Description("Base Cost")]
		BaseCost,
		Quantity,
		Volume,
		Weight,
		[System.ComponentModel.Description("Part Instruction")]
		PartInstruction
	}
}
