using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Wrapper class around parameters passed to the programming point
	/// </summary>
	public class GetCustomerCPMenuOptionsParameters : BaseProgrammingPointParams
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="appObject">App object</param>
		public GetCustomerCPMenuOptionsParameters(clsApplicationObject appObject) : base(appObject) { }
	}
}
