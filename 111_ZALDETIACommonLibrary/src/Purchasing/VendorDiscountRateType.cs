/*
 * Vendor discount rate bases, with display text where given. None sits at 5, between Weight and
 * PartInstruction (6).
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum VendorDiscountRateType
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
		PartInstruction

	}
}
