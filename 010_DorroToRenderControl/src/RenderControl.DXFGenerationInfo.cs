/*
 * Bundles the prime containers, visibility layers and a flag to skip the standard DXF generation.
 */
using System.Collections;
using DorroTo.RenderControl.Primes;

namespace DorroTo.RenderControl
{
	public class DXFGenerationInfo
	{
		public PrimeContainerList PrimeContainers { get; set; }

		public ArrayList VisibilityLayers { get; set; }

		public bool SkipStandardDXFGeneration { get; set; }
	}
}
