using System;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Wrapper Class for the After Delete Shipping Zone Program Point
	/// </summary>
	public class AfterDeleteShippingZoneParam : BaseProgrammingPointParams
	{
		/// <summary>
		/// COnstructor
		/// </summary>
		/// <param name="appObject"></param>
		public AfterDeleteShippingZoneParam(clsApplicationObject appObject) : base(appObject) { }

		/// <summary>
		/// Shipping Zone ID deleted
		/// </summary>
		public Guid ShippingZoneID { get; set; }
	}
}
