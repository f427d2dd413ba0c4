// The module side of the framework that its bootstrapper creates and no file held: the catalogs, the map of
// modules to region names, and the manager and initializer that start a region's modules when it is loaded.
using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CustomUIFramework.Events;
using ZALDETIA.CustomUIFramework.Regions;

namespace ZALDETIA.CustomUIFramework.Modularity
{
    /// <summary>A dealer module: it fills the region it is mapped to.</summary>
    public interface IModule
    {
        /// <summary>
        /// Called by the initializer once for each mapping of this module to the region being
        /// loaded; the region is the one the module fills.
        /// </summary>
        void Initialize(IRegion region, IModuleInitializationInfo moduleInitializationInfo);
    }

    public interface IModuleInitializationInfo
    {
        IEventAggregator GlobalEventAggregator { get; }
        IEventAggregator RegionEventAggregator { get; }
        /// <summary>
        /// Passed through unchanged from ModuleManager.Run, so every module of that region gets the
        /// same object.
        /// </summary>
        object ModuleInitializationArgs { get; }
    }

    public class ModuleInfo
    {
        public ModuleInfo(string moduleName, Type moduleType)
        {
            ModuleName = moduleName;
            // The name may be null; only the type is required, because the initializer creates the
            // module from it.
            ModuleType = moduleType ?? throw new ArgumentNullException(nameof(moduleType));
        }

        public string ModuleName { get; private set; }
        public Type ModuleType { get; private set; }
    }

    public class ModuleRegionMap
    {
        public ModuleRegionMap(ModuleInfo moduleInfo, string regionName)
        {
            ModuleInfo = moduleInfo ?? throw new ArgumentNullException(nameof(moduleInfo));
            // The region name is not checked; it must equal the name given to ModuleManager.Run
            // exactly, case included.
            RegionName = regionName;
        }

        public ModuleInfo ModuleInfo { get; private set; }
        public string RegionName { get; private set; }
    }

    public interface IModuleCatalog
    {
        IEnumerable<ModuleInfo> Modules { get; }
        void AddModule(ModuleInfo moduleInfo);
    }

    internal class ModuleCatalog : IModuleCatalog
    {
        private readonly List<ModuleInfo> m_lModules = new List<ModuleInfo>();

        /// <summary>
        /// The live list, in the order added; duplicates are kept.
        /// </summary>
        public IEnumerable<ModuleInfo> Modules => m_lModules;

        public void AddModule(ModuleInfo moduleInfo)
        {
            m_lModules.Add(moduleInfo ?? throw new ArgumentNullException(nameof(moduleInfo)));
        }
    }

    public interface IModuleRegionMapCatalog
    {
        IEnumerable<ModuleRegionMap> Mappings { get; }
        void AddMapping(ModuleRegionMap mapping);
    }

    public interface IModuleInitializer
    {
        void Initialize(ModuleInfo moduleInfo, IRegion region, object moduleInitializationArgs);
    }

    /// <summary>Creates a module and hands it its region with the global and the region's event aggregators.</summary>
    internal class ModuleInitializer : IModuleInitializer
    {
        private readonly IEventAggregator m_oGlobalEventAggregator;

        public ModuleInitializer(IEventAggregator globalEventAggregator)
        {
            m_oGlobalEventAggregator = globalEventAggregator ?? throw new ArgumentNullException(nameof(globalEventAggregator));
        }

        public void Initialize(ModuleInfo moduleInfo, IRegion region, object moduleInitializationArgs)
        {
            try
            {
                // Needs a public parameterless constructor on a type that implements IModule;
                // otherwise the creation or the cast throws and is wrapped below.
                var oModule = (IModule)Activator.CreateInstance(moduleInfo.ModuleType);
                // Each module gets a fresh info object; the region aggregator comes from the
                // region, so modules of one region share it, while the global one is the same for
                // every module this initializer starts.
                oModule.Initialize(region, new ModuleInitializationInfo(m_oGlobalEventAggregator, region.RegionEventAggregator, moduleInitializationArgs));
            }
            catch (Exception ex)
            {
                // Any failure, whether in creation or in the module's own Initialize, surfaces as
                // ModuleInitializeException with the module name, the assembly's full name and the
                // message, and the original as inner exception.
                throw new ModuleInitializeException(moduleInfo.ModuleName, moduleInfo.ModuleType.Assembly.FullName, ex.Message, ex);
            }
        }
    }

    /// <summary>Starts, for a region just loaded, every module mapped to its name.</summary>
    internal class ModuleManager
    {
        private readonly IModuleInitializer m_oModuleInitializer;
        private readonly IModuleRegionMapCatalog m_oModuleRegionMapCatalog;

        public ModuleManager(IModuleInitializer moduleInitializer, IModuleRegionMapCatalog moduleRegionMapCatalog,
            IRegionManager regionManager, IEventAggregator globalEventAggregator)
        {
            m_oModuleInitializer = moduleInitializer ?? throw new ArgumentNullException(nameof(moduleInitializer));
            m_oModuleRegionMapCatalog = moduleRegionMapCatalog ?? throw new ArgumentNullException(nameof(moduleRegionMapCatalog));
        }

        public void Run(IRegion region, string regionName, object moduleInitializationArgs)
        {
            // Names match by ordinal ==; ToList snapshots the matches so modules that add mappings
            // do not break the loop. Modules start in mapping order, the first failure stops the
            // rest, and a name with no mapping starts nothing.
            foreach (var oMap in m_oModuleRegionMapCatalog.Mappings.Where(m => m.RegionName == regionName).ToList())
                m_oModuleInitializer.Initialize(oMap.ModuleInfo, region, moduleInitializationArgs);
        }
    }
}
