/*
 * Declares Checked and Unchecked; Checked equals zero, so an unset value reads Checked.
 */
namespace ZALDETIA.SchedulerNET
{

	#region Enumeration ScanAssemblyToShipmentLoadChildDefaultValues
	public enum ScanAssemblyToShipmentLoadChildDefaultValues
	{
		Checked,
		Unchecked,
	}
	#endregion
}
