/*
 * Reasons an order is held; None is 0 and ExclusiveOrderHold is 7, right after Verification.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum OrderHoldTypes
	{
        None,
        Manual,
        AutoHold,
        SiteMeasurement,
        CreditLimitHold,
        AckPacketHold,
        Verification,
        ExclusiveOrderHold = 7,
	}
}
