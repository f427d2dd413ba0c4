/*
 * Maps each ConfiguratorTypes value to an int, adding no members to Dictionary.
 */
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ConfiguratorLatestVersionList : Dictionary<ConfiguratorTypes, int>
    {
    }
}
