/*
 * Maps each ConfiguratorTypes value to at most one ConfiguratorPKCache.
 */
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ConfiguratorPKCacheList : Dictionary<ConfiguratorTypes, ConfiguratorPKCache>
    {

    }
}
