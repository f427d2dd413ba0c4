/*
 * A list of ConfiguratorChoice values with a lookup by configurator ID.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization.Formatters.Binary;

namespace ZALDETIA.CommonLibrary
{
    public class ConfiguratorChoiceList : List<ConfiguratorChoice>
    {
        /// <summary>
        /// Linear scan that stops at the first match; an empty list returns false.
        /// </summary>
        public bool ContainsChoiceWithConfiguratorID(Guid ID)
        {
            foreach (ConfiguratorChoice oChoice in this)
            {
                if (oChoice.ConfiguratorID == ID)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
