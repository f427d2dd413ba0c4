/*
 * Holds one cached data object of any type together with the ConfiguratorTypes value it belongs to
 * and a Guid kept in LimitedToVersion; each property is a plain get/set over its field with no
 * checks.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
    public class ConfiguratorPKCache
    {
        private object m_oPKDataCache;
        private ConfiguratorTypes m_eConfiguratorType;
        private Guid m_gLimitedToVersion;
        public object PKDataCache
        {
            get { return m_oPKDataCache; }
            set { m_oPKDataCache = value; }
        }
        public ConfiguratorTypes ConfiguratorType
        {
            get { return m_eConfiguratorType; }
            set { m_eConfiguratorType = value; }
        }
        public Guid LimitedToVersion
        {
            get { return m_gLimitedToVersion; }
            set { m_gLimitedToVersion = value; }
        }
    }
}
