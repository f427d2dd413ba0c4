/*
 * Plain data shared by configurator handling: a struct that carries a configurator's IDs, name,
 * current and new versions for both the configurator and its PK data, a working path, an action
 * and a secondary name and class, plus two enums with fixed integer values.
 */
using System;
using System.Security.AccessControl;
using System.Security.Principal;

namespace ZALDETIA.AutoloaderLib
{
    //This structure is used when sending data to the configurator in AutoloaderObjects.cs.
    public struct ConfiguratorStruct
    {
        public Guid ConfiguratorID;
        public Guid ConfiguratorVersionID;
        public string ConfiguratorName;
        public bool ConfiguratorUpdate;
        public Int32 ConfiguratorVersion;
        public Int32 ConfiguratorNewVersion;
        public bool PKUpdate;
        public Int32 PKVersion;
        public Int32 PKNewVersion;
        public string WorkingPath;
        public ConfiguratorAction Action;
        public string SecondaryConfiguratorName;
        public string SecondaryClassName;
    }

    /// <summary>
    /// Every member has an explicit number, with ErrorCode at -1, so inserting or reordering
    /// members keeps existing values.
    /// </summary>
    public enum ConfiguratorTypes
    {
        ErrorCode = -1, 
        WindowAndDoor = 0, 
        NonConfigPart = 1, 
        Housing = 2, 
        CustomLineItem = 3, 
        NoConfigurator = 4,
        SKU = 5,
        Die = 6,
        NonConfigPartCustom = 7,
        Catalog = 8,
        NCPCatalog = 9,
        CancellationFee = 10,
        ManualLineType = 11,
        ValueAdd = 12,
        Part = 13,
        ServiceOrder = 14,
        CustomImport = 15
    }

    /// <summary>
    /// PKandImage is its own value 2, not a bit mix; PK | Image would give 1, which is Image.
    /// </summary>
    public enum ArchiveType
    {
        PK = 0,
        Image = 1,
        PKandImage = 2
    }
}
