/*
 * Plain data holder for filtering shipping zones. The zone list and branch ID are public fields,
 * not properties.
 */
using System;
using ZALDETIA.CommonLibrary.Scheduling;

namespace WeltaRia.ProgrammingPoints
{
	public class CustomFilterShippingZonesParameters
	{
		public ShippingZoneList ShippingZoneList;
		public Guid ShippingBranchID;
		public string SQLServerConnectionString { get; set; }
	}
}
