using ZALDETIA.ApplicationObject;
using DorroTo.RenderControl;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// The hook reads DXFInfo to produce the DXF output files; it is null until set.
	/// </summary>
	public class DXFGenerationParameters : BaseProgrammingPointParams
	{
		public DXFGenerationParameters(clsApplicationObject appObject) : base(appObject) { }

		/// <summary>
		/// The DXF Structure that contains information about the output files to be generted
		/// </summary>
		public DXFGenerationInfo DXFInfo { get; set; }
	}
}
