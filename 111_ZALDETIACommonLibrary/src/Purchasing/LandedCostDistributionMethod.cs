/*
 * Ways to spread landed cost. Description attributes give display text, while Quantity, Volume and
 * Weight carry none.
 */
using System.ComponentModel;

namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum LandedCostDistributionMethod
	{
		[Description("Base and Landed Cost")]
		BaseAndLandedCost,
		[Description("Base Cost")]
		BaseCost,
		Quantity,
		Volume,
		Weight,
		[Description("Not Distributed")]
		NotDistributed,
		[Description("Part Instruction")]
		PartInstruction,
		[Description("Extra Field 1")]
		ExtraField1,
		[Description("Extra Field 2")]
		ExtraField2

	}
}
