/*
 * Declares three states, Visible, Locked and Hidden, numbered zero to two by default.
 */
namespace ZALDETIA.SchedulerNET
{

	#region Enumeration ScanAssemblyToShipmentLoadChildAssembliesVisibilityValues
	public enum ScanAssemblyToShipmentLoadChildAssembliesVisibilityValues
	{
		Visible,
		Locked,
		Hidden,
	}
	#endregion
}
