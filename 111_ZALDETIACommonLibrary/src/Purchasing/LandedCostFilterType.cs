/*
 * Landed cost filter choices: an item subfilter, a range method, a first-level filter type and a
 * rate type. In the range method PartInstruction is 5 and ExtraField1 is pinned to 7, so
 * ExtraField1 and ExtraField2 take 7 and 8, the same values they hold in LandedCostRateType and
 * LandedCostDistributionMethod, and 6 names no member.
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum LandedCostItemFilterType
	{
		Category,
		Class,
		Group
	}

	public enum LandedCostRangeFilterMethod
	{
		[System.ComponentModel.Description("Base and Landed Cost")]
		BaseAndLandedCost,
		[System.ComponentModel.Description("Base Cost")]
		BaseCost,
		Quantity,
		Volume,
		Weight,
		[System.ComponentModel.Description("Part Instruction")]
		PartInstruction,
		[System.ComponentModel.Description("Extra Field 1")]
		ExtraField1 = 7,
		[System.ComponentModel.Description("Extra Field 2")]
		ExtraField2

	}

	public enum LandedCostFilterType
	{
		Item,
		Range,
		PurchasedPartsGroup
	}

	public enum LandedCostRateType
	{
		[System.ComponentModel.Description("Base and Landed Cost")]
		BaseAndLandedCost,
		[System.ComponentModel.Description("Base Cost")]
		BaseCost,
		Quantity,
		Volume,
		Weight,
		None,
		[System.ComponentModel.Description("Part Instruction")]
		PartInstruction,
		[System.ComponentModel.Description("Extra Field 1")]
		ExtraField1,
		[System.ComponentModel.Description("Extra Field 2")]
		ExtraField2
	}

}
