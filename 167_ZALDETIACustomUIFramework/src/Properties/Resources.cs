// The framework's message texts, which its files read from Properties.Resources and no file held.
namespace ZALDETIA.CustomUIFramework.Properties
{
    /// <summary>
    /// Plain constants rather than resource lookups, so these texts are not localized and are fixed
    /// into the calling code at compile time; the ones with placeholders are meant for
    /// string.Format.
    /// </summary>
    internal static class Resources
    {
        internal const string BootstrapperIsNotInitialized = "The bootstrapper is not initialized: call Initialize first.";
        internal const string BootstrapperSequenceCompleted = "Bootstrapper sequence completed.";
        internal const string CannotAddViewWithoutAName = "A view without a name cannot be added to a region.";
        /// <summary>
        /// {0} is the region name that is already set.
        /// </summary>
        internal const string CannotChangeRegionNameException = "The region name '{0}' cannot be changed once it is set.";
        internal const string ConfiguringModuleCatalog = "Configuring module catalog.";
        internal const string ConfiguringModuleRegionMap = "Configuring module region map.";
        internal const string ConfiguringRegionAdapterMappings = "Configuring region adapter mappings.";
        internal const string ContentControlHasContentException = "The ContentControl already has content; it cannot be used as a region.";
        internal const string CreatingModuleCatalog = "Creating module catalog.";
        internal const string CreatingModuleInitializer = "Creating module initializer.";
        internal const string CreatingModuleRegionMapping = "Creating module region mapping.";
        internal const string CreatingRegionManager = "Creating region manager.";
        internal const string DeactiveNotPossibleException = "A view of a region whose views are all active cannot be deactivated.";
        /// <summary>
        /// {0} is the module name and {1} the region name of the repeated mapping.
        /// </summary>
        internal const string DuplicateModuleRegionMapping = "The module '{0}' is already mapped to the region '{1}'.";
        /// <summary>
        /// Takes the module name, the assembly name and the error message in that order, the same
        /// three values ModuleInitializer hands to ModuleInitializeException.
        /// </summary>
        internal const string FailedToLoadModule = "The module '{0}' from the assembly '{1}' failed to load: {2}";
        /// <summary>
        /// The variant for when the assembly is not known: {0} is the module name and {1} the
        /// message.
        /// </summary>
        internal const string FailedToLoadModuleNoAssemblyInfo = "The module '{0}' failed to load: {1}";
        /// <summary>
        /// {0} holds the failure message.
        /// </summary>
        internal const string GlobalException = "The bootstrapper failed: {0}";
        internal const string InitializingModuleManager = "Initializing module manager.";
        internal const string LoggerWasCreatedSuccessfully = "Logger was created successfully.";
        /// <summary>
        /// {0} is the control type that already has an adapter registered.
        /// </summary>
        internal const string MappingExistsException = "A region adapter is already registered for the type '{0}'.";
        internal const string ModuleCatalogIsNull = "The module catalog is null.";
        internal const string ModuleRegionMapCatalogIsNull = "The module region map catalog is null.";
        /// <summary>
        /// {0} is the control type for which no adapter was found.
        /// </summary>
        internal const string NoRegionAdapterException = "No region adapter is registered for the type '{0}'.";
        internal const string NullLoggerException = "Logging is enabled but no logger was created.";
        /// <summary>
        /// {0} is the action the adapter refused.
        /// </summary>
        internal const string RegionAdapterDoesNotSupportAction = "The region adapter does not support the action '{0}'.";
        internal const string RegionBehaviorAttachCannotBeCallWithNullRegion = "Attach cannot be called while the behavior has no region.";
        internal const string RegionBehaviorRegionCannotBeSetAfterAttach = "The region of a behavior cannot be set after Attach.";
        /// <summary>
        /// {0} is the region name and {1} the cause.
        /// </summary>
        internal const string RegionCreationException = "The region '{0}' could not be created: {1}";
        internal const string RegionNameCannotBeEmptyException = "A region name cannot be empty.";
        internal const string RegionViewExistsException = "The view is already in the region.";
        /// <summary>
        /// {0} is the view name already used in the region.
        /// </summary>
        internal const string RegionViewNameExistsException = "A view named '{0}' is already in the region.";
        /// <summary>
        /// {0} names the offending string; for example, string.Format with "regionName" gives The
        /// string 'regionName' cannot be null or empty.
        /// </summary>
        internal const string StringCannotBeNullOrEmpty = "The string '{0}' cannot be null or empty.";
        internal const string TargetRegionMustBeFrameworkElementOrControl = "A region target must be a FrameworkElement or a Control.";
        internal const string ViewCannotBeNull = "The view cannot be null.";
        internal const string ViewNotInRegionException = "The view is not in the region.";
    }
}
