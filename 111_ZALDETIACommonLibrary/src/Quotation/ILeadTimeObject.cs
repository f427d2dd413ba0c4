/*
 * Exposes a lead time and a purchasing lead time as read-only integers.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public interface ILeadTimeObject
	{
		#region Properties
			int LeadTime { get; }
			int PurchasingLeadTime { get; }
		#endregion
	}
}
