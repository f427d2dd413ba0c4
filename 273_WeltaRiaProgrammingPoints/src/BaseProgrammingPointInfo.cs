using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Programming Points that inherit from this class will have added support for Program Extensions in Configuration Manager
	/// </summary>
	public class BaseProgrammingPointInfo : BaseProgrammingPointParams
	{
		/// <summary>
		/// BaseProgrammingPointInfo Constructor
		/// </summary>
		/// <param name="appObject">Application Object</param>
		public BaseProgrammingPointInfo(clsApplicationObject appObject) : base(appObject) { }
	}
}
