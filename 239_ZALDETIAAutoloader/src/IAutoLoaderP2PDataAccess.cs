using System;

namespace ZALDETIA.Autoloader
{
    /// <summary>
    /// Contract for querying a single peer server's cache.
    /// </summary>
    public interface IAutoLoaderP2PDataAccess
    {
        /// <summary>
        /// Takes no server argument, so it checks whatever peer this instance was built for.
        /// </summary>
        bool IsAlive();

        /// <summary>
        /// Test that peer server has the version in its cache.
        /// </summary>
        bool HasPKVersion(Guid ConfiguratorID, int pkVersion);
    }


}
