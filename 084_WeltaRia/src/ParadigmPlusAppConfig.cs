using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Xml;

namespace WeltaRia
{
    /// <summary>
    /// The configurator's application settings. The configuration file is XML whose root holds
    /// one element per setting, named after its property; settings the file leaves out keep
    /// their defaults, and a missing file leaves every default.
    /// </summary>
    public class ParadigmPlusAppConfig
    {
        private string m_sConfigFile;

        public ParadigmPlusAppConfig(string configFile)
        {
            m_sConfigFile = configFile;
            Load();
        }

        /// <summary>A copy of another brand's settings, then loaded for this brand.</summary>
        public ParadigmPlusAppConfig(ParadigmPlusAppConfig source, int brandID)
        {
            CopyAndAddReferenceBrand(source, brandID);
        }

        /// <summary>Takes source's settings, then reads the configuration file for brandID over them.</summary>
        public void CopyAndAddReferenceBrand(ParadigmPlusAppConfig source, int brandID)
        {
            m_sConfigFile = source.m_sConfigFile;
            foreach (PropertyInfo p in GetType().GetProperties())
                if (p.CanWrite) p.SetValue(this, p.GetValue(source, null), null);
            PKCacheExclusion = new List<ZALDETIA.CommonLibrary.PKDLLTypes>(source.PKCacheExclusion);
            LoadConfigurationFile(brandID);
        }

        /// <summary>Reads the configuration file again and records the brand it was loaded for.</summary>
        public void LoadConfigurationFile(int brandID)
        {
            Load();
            LoadedBrandID = brandID;
        }

        private void Load()
        {
            if (string.IsNullOrEmpty(m_sConfigFile) || !File.Exists(m_sConfigFile)) return;
            XmlDocument doc = new XmlDocument();
            doc.Load(m_sConfigFile);
            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                PropertyInfo p = GetType().GetProperty(node.Name);
                TypeConverter tc = p == null || !p.CanWrite ? null : TypeDescriptor.GetConverter(p.PropertyType);
                if (tc != null && tc.CanConvertFrom(typeof(string)))
                    p.SetValue(this, tc.ConvertFromInvariantString(node.InnerText.Trim()), null);
            }
        }

        [Flags]
        public enum PKCacheLogUsageOptions
        {
            None = 0,
            LogPKCacheHitMessages = 1,
            LogPKCacheMissMessages = 2,
            LogPKCacheClassAdd = 4,
        }

        public int CommandTimeOut { get; set; } = 30;
        public int LoadedBrandID { get; set; }
        public PKCacheLogUsageOptions LogPKCacheUsage { get; set; }
        public List<ZALDETIA.CommonLibrary.PKDLLTypes> PKCacheExclusion { get; set; } = new List<ZALDETIA.CommonLibrary.PKDLLTypes>();
        public string CommentDefaultValue { get; set; } = string.Empty;
        public string PKCustomSetupChargeName { get; set; } = string.Empty;
        public bool UseProductGroupDates { get; set; }
        public bool SetParentWindowsetOnLoad { get; set; }
        public bool AllowLooks { get; set; }
        public bool WindowGrilleAppsAndGrillePatternsContainGenericObjects { get; set; }
        public ZALDETIA.CommonLibrary.SharedDatabasesForTerminalServices SharedDatabasesForTerminalServices { get; set; }
        public bool UseSharedAppFolderForTerminalServices { get; set; }
        public bool EnableMarketingText { get; set; }
        public bool UseTokenFiltering { get; set; }
        public bool UseRaptorDB { get; set; }
        public bool CacheNFRCDataToFileSystem { get; set; }
        public bool Trace { get; set; }
        public TraceLevels TraceLevel { get; set; }
        public bool EnableDataAccessCache { get; set; }
        /// <summary>The data access cache's time-to-live settings, as XML.</summary>
        public string DataAccessCacheTimeToLiveSetting { get; set; }
        public bool LogPKCacheLoadingErrors { get; set; }
        public bool TraceShowStack { get; set; }
        public bool TraceShowCaller { get; set; }
        public bool DisplayPKUpdateUnansweredErrors { get; set; }
        public bool UseExtendedMullDatabaseStructure { get; set; }
        public bool ResolveADPStockUnitMatching { get; set; }
        public bool RunSecondPassForMullingGroups { get; set; }
        public bool DoNotSyncMWGsWithMullsAndWithoutMulls { get; set; }
        public bool CloseEnds { get; set; }
        public bool SwapFlankersOnFacingChange { get; set; }
        public bool GenerateBOMDuringLeadTimeCalculation { get; set; }
        public bool UnlockVertMullsWhenStacked { get; set; }
        public bool SplitHMullsBasedOnVMulls { get; set; }
        public bool SkipPricingBeforeGenerateBOM { get; set; }
        public bool HideFactoryMull { get; set; }
        public bool ShowFieldMull { get; set; } = true;
        public bool ShowCommonMull { get; set; } = true;
        public bool ShowAlignedWithMull { get; set; } = true;
        public bool LockMullType { get; set; }
        public bool SerializeDimensionAnswerList { get; set; }
        public bool PKSetsStockUnitHash { get; set; }
        public bool GrillesOnGlassSubunits { get; set; }
        public bool CloneBeforeHashing { get; set; }
        public bool ApplyUnansweredInsteadOfDefaultAnswer { get; set; }
        public bool AlternateValuesEnabled { get; set; }
        public string AllowedCharactersRegEx { get; set; } = string.Empty;
        public string CustomDimensionNameWidth { get; set; } = string.Empty;
        public string CustomDimensionNameHeight { get; set; } = string.Empty;
        public string MullWidthQuestionName { get; set; } = "Mull Width";
        public string MullHeightQuestionName { get; set; } = "Mull Height";
        public string MullOptionQuestionName { get; set; } = "Mull Option";
        public string InteriorGrilleName { get; set; } = "Interior";
        public string ExteriorGrilleName { get; set; } = "Exterior";
        public string BetweenGlassGrilleName { get; set; } = "Between Glass";
        public Color DrawingLineColorInsteadOfWhite { get; set; } = Color.White;
        public Color DrawingBackgroundColor { get; set; } = Color.Black;
        public CalculateStartYsVersions CalculateStartYsVersion { get; set; }
        public ZALDETIA.CommonLibrary.Brands.BrandList Brands { get; set; }
    }
}
