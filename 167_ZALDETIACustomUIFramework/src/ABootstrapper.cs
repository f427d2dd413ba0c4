using ZALDETIA.CustomUIFramework.Events;
using ZALDETIA.CustomUIFramework.Modularity;
using ZALDETIA.CustomUIFramework.Properties;
using ZALDETIA.CustomUIFramework.Regions;
using ZALDETIA.CustomUIFramework.Regions.RegionMappingAdapters;
using WeltaRia.Log;
using System;
using System.Globalization;
using System.IO;
using System.Windows.Controls;
using System.Windows.Forms;

namespace ZALDETIA.CustomUIFramework
{
    /// <summary>
    /// Base class the host derives from. Initialize builds the region and module infrastructure
    /// once, and only after that can LoadCustomRegion attach modules to host controls.
    /// </summary>
    public abstract class ABootstrapper
    {
        #region PrivateMembers

        /// <summary>
        /// CreateLogger places this file in the process's current working directory.
        /// </summary>
        private const string LOG_FILE_NAME = "UIFramework.log";

        /// <summary>
        /// Created together with the bootstrapper, so the module initializer and module manager
        /// receive this same instance, and GlobalEventAggregator always returns it.
        /// </summary>
        private readonly IEventAggregator m_oEventAggregator = new EventAggregator();

        #endregion PrivateMembers

        #region Properties

        /// <summary>
        /// <see cref="ModuleManager"/> Manages Module Initialization and Module Registrations.
        /// </summary>
        private ModuleManager ModuleManager { get; set; }

        /// <summary>
        /// Enable logging. Provided value can be changed like the clients require.
        /// </summary>
        protected virtual bool EnableLogging { get; set; }

        /// <summary>
        /// Determines whether the bootstrapper was called at least once.
        /// </summary>
        protected bool IsInitialized { get; set; }

        /// <summary>
        /// A global event aggregator accessible by the shell application and modules.
        /// </summary>
        public IEventAggregator GlobalEventAggregator
        {
            get
            {
                return m_oEventAggregator;
            }
        }

        /// <summary>
        /// A reference to the Log Utility.
        /// </summary>
        protected LogUtility Logger { get; set; }

        /// <summary>
        /// <see cref="ModuleCatalog"/> that stores all the modules which will be initialized.
        /// </summary>
        protected IModuleCatalog ModuleCatalog { get; set; }

        /// <summary>
        /// <see cref="ModuleRegionMapCatalog"/> that stores all the module types and their associated RegionName.
        /// </summary>
        protected IModuleRegionMapCatalog ModuleRegionMapCatalog { get; set; }

        /// <summary>
        /// Each module must be implement IModuleInitializer.
        /// </summary>
        protected IModuleInitializer ModuleInitializer { get; set; }

        /// <summary>
        /// <see cref="RegionAdapterMappings"/> is a class that provides methods to map controls to their associated adapters.
        /// </summary>
        internal IRegionAdapterMappings RegionAdapterMappings { get; set; }

        /// <summary>
        /// <see cref="RegionBehaviorFactory"/> <seealso cref="IRegionBehaviorFactory"/> <seealso cref="RegionBehaviorCollection"/>
        /// </summary>
        protected IRegionBehaviorFactory RegionBehaviorFactory { get; set; }

        /// <summary>
        /// <see cref="RegionManager"/> Orchestrates the creation of <see cref="Region"/> which can collect views.
        /// </summary>
        protected IRegionManager RegionManager { get; set; }

        #endregion Properties

        #region Private Methods

        /// <summary>
        /// When Called gives <see cref="ABootstrapper"/> a reference to a log utility provided by client.
        /// </summary>
        protected virtual void CreateLogger()
        {
            // This uses the working directory at the moment Initialize runs, which is not
            // necessarily the executable's folder.
            Logger = new LogUtility(Directory.GetCurrentDirectory(), LOG_FILE_NAME);
        }

        /// <summary>
        /// Creates the <see cref="ModuleCatalog"/>.
        /// </summary>
        protected virtual void CreateModuleCatalog()
        {
            ModuleCatalog = new ModuleCatalog();
        }

        /// <summary>
        /// Creates the <see cref="ModuleRegionMapCatalog"/>.
        /// </summary>
        protected virtual void CreateModuleRegionMappingCatalog()
        {
            ///Type: ModuleRegionMapCatalog
            ModuleRegionMapCatalog = new ModuleRegionMapCatalog();
        }

        /// <summary>
        /// <see cref="ModuleCatalog"/> reserved for future use.
        /// </summary>
        /// <exception cref="NullReferenceException"/>
        protected virtual void ConfigureModuleCatalog()
        {
            // Throws if a CreateModuleCatalog override left the catalog null.
            if (ModuleCatalog == null)
                throw new NullReferenceException(Resources.ModuleCatalogIsNull);
        }

        /// <summary>
        /// <see cref="ModuleRegionMapCatalog"/> reserved for future use.
        /// </summary>
        /// <exception cref="NullReferenceException"/>
        protected virtual void ConfigureModuleRegionMapCatalog()
        {
            // Throws if a CreateModuleRegionMappingCatalog override left the map catalog null.
            if (ModuleRegionMapCatalog == null)
                throw new NullReferenceException(Resources.ModuleRegionMapCatalogIsNull);
        }

        /// <summary>
        /// Supply a <see cref="ModuleManager"/> reference to <see cref="ABootstrapper"/>. 
        /// <see cref="ModuleManager"/> Initializes new modules.
        /// </summary>
        protected virtual void InitializeModuleManager()
        {
            // Must run after CreateModuleInitializer, CreateModuleRegionMappingCatalog and
            // CreateRegionManager, because it captures those references as they are at this point.
            ModuleManager = new ModuleManager(ModuleInitializer, ModuleRegionMapCatalog, RegionManager, GlobalEventAggregator);
        }

        /// <summary>
        /// <see cref="RegionManager"/> Orchestrates the creation of<see cref="Region"/> which can collect views.
        /// </summary>
        protected virtual void CreateRegionManager()
        {
            // Needs RegionAdapterMappings, so ConfigureRegionAdapterMappings must already have
            // run; a null mapping table throws here.
            RegionManager = new RegionManager(RegionAdapterMappings);
        }

        /// <summary>
        /// A new <see cref="ModuleInitializer"/> which all modules must be inherit from and which initializes modules.
        /// </summary>
        protected virtual void CreateModuleInitializer()
        {
            ModuleInitializer = new ModuleInitializer(GlobalEventAggregator);
        }

        #region Region Adapter Mappings

        /// <summary>
        /// Configures the <seealso cref="RegionAdapterMappings" /> for this bootstrapper. 
        /// This is where all adapter mappings are configured.
        /// <example>
        /// <c> RegionAdapterMappings.RegisterMapping(typeof(StackPanel), new StackPanelAdapter(RegionBehaviorFactory) );</c>
        /// </example>
        /// <seealso cref="StackPanelAdapter">StackPanelAdapter</seealso>
        /// <seealso cref="TabControlAdapter">TabControlAdapter</seealso>
        /// <seealso cref="ToolStripAdapter">ToolStripAdapter</seealso>
        /// <seealso cref="ContentRegionAdapter">ContentRegionAdapter</seealso>
        /// <seealso cref="GridAdapter">GridAdapter</seealso>
        /// <seealso cref="WindowsPanelAdapter">WindowsPanelAdapter</seealso>
        /// </summary>
        protected virtual void ConfigureRegionAdapterMappings()
        {
            #region Region Mappings

            // Each call starts a fresh table. RegisterMapping throws on a duplicate type, so an
            // override that calls base and then registers one of these types again fails. Lookup
            // walks base types, so subclasses of these controls use the same adapters.
            RegionAdapterMappings = new RegionAdapterMappings();
            RegionAdapterMappings.RegisterMapping(typeof(StackPanel), new StackPanelAdapter(RegionBehaviorFactory));
            RegionAdapterMappings.RegisterMapping(typeof(System.Windows.Forms.Panel), new WindowsPanelAdapter(RegionBehaviorFactory));
            RegionAdapterMappings.RegisterMapping(typeof(ContentControl), new ContentRegionAdapter(RegionBehaviorFactory));
            RegionAdapterMappings.RegisterMapping(typeof(Grid), new GridAdapter(RegionBehaviorFactory));
            RegionAdapterMappings.RegisterMapping(typeof(ToolStrip), new ToolStripAdapter(RegionBehaviorFactory));
            RegionAdapterMappings.RegisterMapping(typeof(System.Windows.Forms.TabControl), new TabControlAdapter(RegionBehaviorFactory));

            #endregion Region Mappings
        }

        /// <summary>
        /// This is where the default Region behaviors are configured.
        /// <seealso cref="IRegionBehaviorFactory"/>
        /// </summary>
        protected virtual IRegionBehaviorFactory ConfigureDefaultRegionBehaviors()
        {
            return new RegionBehaviorFactory();
        }

        #endregion Region Adapter Mappings

        #endregion Private Methods

        #region Public Methods

        /// <summary>
        /// <see cref="LoadCustomRegion(object, string, object)"/> Provides an ability to clients to attach their modules to an already existing Region/<see cref="IRegion"/>
        /// </summary>
        /// <param name="targetRegionElement">The custom region that is defined by clients and used to associate with a region.</param>
        /// <param name="regionNameForModuleToAttach">The name given for the custom region.</param>
        /// <param name="moduleInitializationInfo">A Key value Pair containing the info needed to initialize a module. Can be null.</param>
        /// <exception cref="ArgumentNullException">An ArgumentNullException is thrown if targetRegionElement is null or string is null or empty.</exception>
        /// <exception cref="Exception">An Exception is thrown if the bootstrapper is not initialized or if PopulateRegion throws an Exception. Exception messages are Module specific and customer developer must be verify implementation.</exception>
        public virtual IRegionWrapper LoadCustomRegion(
            object targetRegionElement,
            string regionNameForModuleToAttach,
            object moduleInitializationInfo)
        {
            if (targetRegionElement == null)
                throw new ArgumentNullException(nameof(targetRegionElement));

            if (string.IsNullOrEmpty(regionNameForModuleToAttach))
                throw new ArgumentNullException(nameof(regionNameForModuleToAttach));

            // RegionManager and ModuleManager exist only after Initialize has completed, which is
            // why this check comes before any region work.
            if (!IsInitialized)
                throw new Exception(Resources.BootstrapperIsNotInitialized);

            try
            {
                // Rejects anything that is neither a WPF FrameworkElement nor a Windows Forms
                // Control before any adapter lookup.
                TargetFrameworkElement.ValidateObjectTypeOrThrow(targetRegionElement);

                // Add Custom Region and Populate it with the Module.
                return LoadCustomRegionInner(targetRegionElement, regionNameForModuleToAttach, moduleInitializationInfo);
            }
            catch (Exception ex)
            {
                // The exception is written to the log only when EnableLogging is set, and "throw;"
                // keeps the original stack trace.
                PostMessageToLogFile(ex.ToString());
                throw;
            }
        }

        /// <summary>
        /// <see cref="LoadCustomRegionInner(object, string, object)"/> Provides an ability to clients to attach their modules to an already existing Region/<see cref="IRegion"/>.
        /// </summary>
        /// <param name="targetRegionElement">The custom region that is defined by clients and used to associate with a region.</param>
        /// <param name="regionNameForModuleToAttach">The name given for the custom region.</param>
        /// <param name="moduleInitializationInfo">A Key value Pair containing the info needed to initialize a module. Can be null.</param>
        /// <exception cref="ArgumentNullException">An ArgumentNullException is thrown if targetRegionElement is null or string is null or empty.</exception>
        /// <exception cref="Exception">An Exception is thrown if PopulateRegion throws an Exception. Exception messages are Module specific and customer developer must be verify implementation.</exception>
        private IRegionWrapper LoadCustomRegionInner(
            object targetRegionElement,
            string regionNameForModuleToAttach,
            object moduleInitializationInfo)
        {
            // A null region ends the call with null, and no module is run.
            var oRegion = RegionManager.AddRegion(targetRegionElement, regionNameForModuleToAttach);
            if (oRegion == null)
                return null;

            // Hands the new region, its name and the caller's initialization info, which may be
            // null, to the module manager.
            ModuleManager.Run(oRegion, regionNameForModuleToAttach, moduleInitializationInfo);

            // The caller gets only the region's own event aggregator, not the region itself.
            return RegionWrapper.CastToRegionWrapper(oRegion);
        }

        /// <summary>
        /// Call this in derived classes where the bootstapper is started.
        /// </summary>
        public virtual void Initialize()
        {
            // Repeated calls after a successful run do nothing. A run that threw leaves
            // IsInitialized false, so a later call repeats every step from the start.
            if (IsInitialized)
                return;

            if (EnableLogging)
                CreateLogger();

            // A CreateLogger override that leaves Logger null is rejected before any step runs.
            if (EnableLogging && Logger == null)
                throw new InvalidOperationException(Resources.NullLoggerException);

            // The step order matters. The region manager needs the adapter mappings, and the
            // module manager needs the initializer, the region map catalog and the region manager
            // to exist first.
            try
            {
                PostMessageToLogFile(Resources.LoggerWasCreatedSuccessfully);

                RegionBehaviorFactory = ConfigureDefaultRegionBehaviors();

                PostMessageToLogFile(Resources.ConfiguringRegionAdapterMappings);
                ConfigureRegionAdapterMappings();

                PostMessageToLogFile(Resources.CreatingRegionManager);
                CreateRegionManager();

                PostMessageToLogFile(Resources.CreatingModuleCatalog);
                CreateModuleCatalog();

                PostMessageToLogFile(Resources.ConfiguringModuleCatalog);
                ConfigureModuleCatalog();

                PostMessageToLogFile(Resources.CreatingModuleRegionMapping);
                CreateModuleRegionMappingCatalog();

                PostMessageToLogFile(Resources.ConfiguringModuleRegionMap);
                ConfigureModuleRegionMapCatalog();

                PostMessageToLogFile(Resources.CreatingModuleInitializer);
                CreateModuleInitializer();

                PostMessageToLogFile(Resources.InitializingModuleManager);
                InitializeModuleManager();

                // Set only after every step has succeeded, so a failure in any step leaves the
                // bootstrapper uninitialized.
                IsInitialized = true;
                PostMessageToLogFile(Resources.BootstrapperSequenceCompleted);
            }
            catch (Exception ex)
            {
                PostMessageToLogFile(string.Format(CultureInfo.CurrentCulture, Resources.GlobalException, ex));
                throw;
            }
        }

        /// <summary>
        /// Central location for any log messages. 
        /// </summary>
        /// <param name="message"> The message passed to log file to be outputted.</param>
        /// <seealso cref="LogUtility"/>
        private void PostMessageToLogFile(string message)
        {
            // With logging disabled every message is dropped. With logging enabled, a null logger
            // or an empty message throws, and inside Initialize that aborts startup.
            if (!EnableLogging)
                return;

            if (Logger == null)
                throw new InvalidOperationException(Resources.NullLoggerException);

            if (string.IsNullOrEmpty(message))
                throw new ArgumentNullException(nameof(message));

            Logger.PostMessage(message);
        }

        #endregion Public Methods
    }
}
