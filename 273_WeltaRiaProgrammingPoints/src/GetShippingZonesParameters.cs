/*
 * Carries the application object, a shipping branch ID and a list of user ID strings. The list
 * starts null and the ID starts as Guid.Empty.
 */
using System;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	public class GetShippingZonesParameters : BaseProgrammingPointParams
	{
		#region Public Properties

		public Guid ShippingBranchID { get; set; }
		public List<string> UserIdList { get; set; }

		#endregion

		#region Constructors

		public GetShippingZonesParameters(clsApplicationObject appObject)
			: base(appObject)
		{
		}

		#endregion
	}
}
