using System;
using System.Linq;

namespace WeltaRia.WarmStart
{
    /// <summary>
    /// Used to specify what type the pre-load as
    /// </summary>
    internal enum WarmStartPreloadTypes
    {
        /// <summary>
        /// Used to pre-load standby-cache from a file listing
        /// </summary>
        StandbyCacheFile,

        /// <summary>
        /// Used to pre-load a windowset and cache the standby cache
        /// </summary>
        PKWindowset,

        /// <summary>
        /// Used to perform the standby caching from the wsPKPreloadStandbyCacheElementValueTypes.PKLocation value. 
        /// The group PK DLL is performed from the wsPKPreloadStandbyCacheElementValueTypes.Type. Based on Type being performed,"
        /// additional information will be required based upon the needs. For group, Type is expected and nothing else. For
        /// markup, the MarkupID is required. For leaflib, the "ElementStandbyCacheRecordIDColor" is also required. The PK Location may be
        /// null in which case the currently running Configurator will be used instead
        /// </summary>
        PKStandbyCache,

        /// <summary>
        /// Used to perform PreJIT
        /// </summary>
        PreJIT,

        /// <summary>
        /// Used with PK so it will find the PK file
        /// </summary>
        PreJITPK,
    }
}
