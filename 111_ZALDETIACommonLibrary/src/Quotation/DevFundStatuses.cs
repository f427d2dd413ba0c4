/*
 * Development fund request states; Applicable and NonApplicable are set explicitly to 5 and 6.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum DevFundStatuses
	{
		None,
		Requested,
		Approved,
		Denied,
		Complete,
		Applicable = 5,
		NonApplicable = 6
	}
}
