using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.Xml;

namespace WeltaRia.Data
{
    /// <summary>
    /// Used to house time to live setting for the SQL caching used by Paradigm. 
    /// The defaults can be overridden by the application configuration setting "DataAccessCacheTimeToLiveSetting".
    /// Its root element holds "Settings" nodes, each of which holds elements with a "Type" and a "Time" child, e.g.:
    ///    <Setting>
    ///		     <Type>5</Type>
    ///		     <Time>01:00:00</Time>
    ///	    </Setting>
    /// NOTE: You can turn off the cache for a type by making its Time "00:00:00".
    /// </summary>
    internal class DataAccessCacheTimeToLiveSettings
    {
        /// <summary>
        /// The enum types with an associated database type so that there can be consistency between the two.
        /// </summary>
        public enum CacheTypes
        {
            GlobalSystemSetting = 0,
            Attribute = 1,
            Attribute12 = 2,
            PricingAttribute = 3,
            QuestionExtraFields = 4,
            AttributeTableFormat = 5,
            PKClientGroupingIds = 6,
            EntryDoorTemplate = 7,
            ProductLists = 8,
            ProductFilters = 9, 
            ProductListKeywords = 10,
            ProductTree = 11,
            BomTemplates = 12,
            SchemaVersion = 13,
            BusinessSegmentCode = 14,
            Dimension,
            AttributeDictionary = Attribute,
            Price = PricingAttribute
        }

        /// <summary>
        /// Holds the lifetime for one cache type; a zero lifetime means that type is not cached.
        /// </summary>
        public class DataAccessCacheSetting
        {
            public DataAccessCacheSetting(TimeSpan timeToLive)
            {
                TimeToLive = timeToLive;
            }

            public TimeSpan TimeToLive { get; private set; }
        }

        private Dictionary<CacheTypes, DataAccessCacheSetting> _settings;
        private ParadigmPlusAppConfig _appConfiguration;
        private int _loadedBrandID;

        public DataAccessCacheTimeToLiveSettings(ParadigmPlusAppConfig appConfiguration)
        {
            _appConfiguration = appConfiguration;
            _settings = new Dictionary<CacheTypes, DataAccessCacheSetting>(Enum.GetNames(typeof(CacheTypes)).Length);
            // -2 cannot match a loaded brand ID, so the first call to Enabled always loads the
            // settings.
            _loadedBrandID = -2;
        }

        /// <summary>
        /// This does not reload the settings and throws if the type is missing, so call Enabled
        /// first and call this only when it returns true.
        /// </summary>
        public TimeSpan TimeToLive(CacheTypes type)
        {
            return _settings[type].TimeToLive;
        }

        public bool Enabled(CacheTypes type)
        {
            ValidateSettings();
            DataAccessCacheSetting setting;
            // A missing entry counts as disabled; this covers the case where the cache is turned
            // off in the configuration and nothing was added.
            return _settings.TryGetValue(type, out setting) && setting.TimeToLive != TimeSpan.Zero;
        }

        /// <summary>
        /// Copies the values out of this one into a new one for editing without issue.
        /// </summary>
        /// <param name="appConfig">Will probably always be this._appConfig which is just being used so we don't have to make a new object per call.</param>
        /// <returns></returns>
        public DataAccessCacheTimeToLiveSettings Clone(ParadigmPlusAppConfig appConfig)
        {
            DataAccessCacheTimeToLiveSettings newSetting = new DataAccessCacheTimeToLiveSettings(appConfig);
            newSetting._loadedBrandID = this._loadedBrandID;
            foreach (KeyValuePair<CacheTypes, DataAccessCacheSetting> setting in _settings)
            {
                newSetting._settings.Add(setting.Key, setting.Value);
            }
            return newSetting;
        }

        private void ReloadSettings()
        {
            // Everything is cleared first, so turning the cache off leaves no types enabled.
            _settings.Clear();
            // The brand is recorded before the early return, so a disabled cache is not reloaded
            // on every call.
            _loadedBrandID = _appConfiguration.LoadedBrandID;
            if (!_appConfiguration.EnableDataAccessCache)
            {
                return;
            }

            // DEFAULTS
            _settings.Add(CacheTypes.GlobalSystemSetting, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.Attribute, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.Attribute12, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.PricingAttribute, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.QuestionExtraFields, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.AttributeTableFormat, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.PKClientGroupingIds, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.EntryDoorTemplate, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.ProductLists, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.ProductFilters, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.ProductListKeywords, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.ProductTree, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.BomTemplates, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.SchemaVersion, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));
            _settings.Add(CacheTypes.BusinessSegmentCode, new DataAccessCacheSetting(TimeSpan.FromMinutes(15)));

            // SWITCH OUT BASED ON NODE SETTING
            string settingsXML = _appConfiguration.DataAccessCacheTimeToLiveSetting;
            // With no override XML, every type keeps the 15 minute default.
            if (string.IsNullOrWhiteSpace(settingsXML))
            {
                // DA setting is not present, processing is complete.
                return;
            }

            XmlDocument xDoc = new XmlDocument();
            // A null resolver stops the XML from loading external resources.
            xDoc.XmlResolver = null;
            xDoc.LoadXml(settingsXML);
            XmlNode rootNode = xDoc.DocumentElement;

            // Loop through the records and put them into _settings
            if (rootNode.NodeType == XmlNodeType.Element)
            {
                foreach (XmlNode settingsNode in rootNode.ChildNodes)
                {
                    // Only children of the root named "Settings" are read, each holding Setting
                    // entries.
                    if (settingsNode.Name == "Settings")
                    {
                        foreach (XmlNode settingNode in settingsNode.ChildNodes)
                        {
                            if (settingNode.NodeType == XmlNodeType.Element)
                            {
                                // A missing Type or Time node, or text that does not parse, throws
                                // here and ends the reload partway through.
                                CacheTypes settingType = (CacheTypes)int.Parse(settingNode.SelectSingleNode("Type").InnerText);
                                // The "c" format is the invariant form [d.]hh:mm:ss, so "01:00:00"
                                // gives one hour.
                                TimeSpan ttl = TimeSpan.ParseExact(settingNode.SelectSingleNode("Time").InnerText, "c", System.Globalization.CultureInfo.InvariantCulture);

                                // Numbers that are not known types are ignored rather than added.
                                if (_settings.ContainsKey(settingType))
                                {
                                    _settings[settingType] = new DataAccessCacheSetting(ttl);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Settings are reloaded whenever the loaded brand changes, so each brand gets its own
        /// overrides.
        /// </summary>
        private void ValidateSettings()
        {
            if (_appConfiguration != null && _loadedBrandID != _appConfiguration.LoadedBrandID)
            {
                ReloadSettings();
            }
        }
    }
}
