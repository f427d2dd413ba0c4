/*
 * Special order work states; Inactive is 4 and NotStarted is 5.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum SpecialOrderWorkStatuses
	{
		None,
		Open,
		WIP,
		Return,
		Inactive = 4,
		// Named by 070 (LineItemInfo).
		NotStarted = 5,
	}
}
