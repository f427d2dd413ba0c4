using System;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Wrapper class for Programming point param.
	/// </summary>
	public class AfterDeleteShippingBranchParam : BaseProgrammingPointParams
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="appObject"></param>
		public AfterDeleteShippingBranchParam(clsApplicationObject appObject) : base(appObject) { }

		/// <summary>
		/// ShippingBranchID that the user deleted
		/// </summary>
		public Guid ShippingBranchID { get; set; }
	}
}
