// The contract of the DXF exporter that RenderDXF.DrawVdDXF loads by name from the VectorDrawLib assembly.
using System.Collections;

namespace DorroTo.RenderControl
{
	public interface IVectorDrawLib
	{
		void ExportAs(ArrayList PrimeContainers, ArrayList VisibilityLayers, string FileName);
	}
}
