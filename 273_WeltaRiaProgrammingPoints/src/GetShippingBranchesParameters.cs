/*
 * Carries the application object and a list of user ID strings. The constructor does not create
 * the list, so it stays null until set.
 */
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	public class GetShippingBranchesParameters : BaseProgrammingPointParams
	{
		#region Public Properties

		public List<string> UserIdList { get; set; }

		#endregion

		#region Constructors

		public GetShippingBranchesParameters(clsApplicationObject appObject)
			: base(appObject)
		{
		}

		#endregion
	}
}
