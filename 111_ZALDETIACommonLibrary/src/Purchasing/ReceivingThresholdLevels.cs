/*
 * Level a receiving threshold applies at: purchased parts group or purchase order.
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum ReceivingThresholdLevels
	{
        PurchasedPartsGroup,
        PurchaseOrder
		
	}
}
