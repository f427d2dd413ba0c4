// NonConfiguredPartsAssemblyResolver: the configurator call (092) creates "<class name>AssemblyResolver" from the
// configurator's assembly in the configurator's own domain before the configurator itself: the window and door
// configurator's resolver (059), as the sun room configurator's is.
using System.Collections.Generic;

namespace ZALDETIA.NonConfiguredParts
{
    public class NonConfiguredPartsAssemblyResolver : WeltaRia.WindowAndDoorConfiguratorAssemblyResolver
    {
        public NonConfiguredPartsAssemblyResolver(string Path, List<string> workingPaths) : base(Path, workingPaths) { }
    }
}
