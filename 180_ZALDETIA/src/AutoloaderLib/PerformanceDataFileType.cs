/*
 * Names kinds of performance data file by codes 1 to 4. None, 0, is the default of an unset value.
 */
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
    public enum PerformanceDataFileType
    {
        None = 0,
        Autoloader = 1,
        ParadigmPlus = 2,
        Configurator = 3,
        Integration = 4
    }
}
