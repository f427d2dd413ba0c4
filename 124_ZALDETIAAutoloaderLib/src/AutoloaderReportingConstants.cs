using System;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Spaced 100 apart. Run and Failure match AutoloaderUpdaterOperationSubTypeOffset.
    /// </summary>
    public enum AutoloaderOperationSubTypeOffset
    {
        Run = 100,
        Failure = 200,
        Cancel = 300,
    }
    public enum AutoloaderUpdaterOperationSubTypeOffset
    {
        Run = 100,
        Failure = 200,
    }

    public enum AutoloaderUpdaterFailureCodes
    {
        None = 0,
        InvalidConfigurationFile = 1,
        ErrorRetrievingAutoloaderFilesList = 2,
        ErrorDownloadingFiles = 3,
        ErrorCopyingFiles = 4,
    }
    /// <summary>
    /// Starts at 1, so default(AutoloaderUpdaterContext), which is 0, is not a defined member.
    /// </summary>
    public enum AutoloaderUpdaterContext
    {
        Manual = 1,
        Repair = 2,
        BaseCamp = 3,
        SilentMode = 4,
        ApplicationMode = 5,
        Web = 6
    }
    /// <summary>
    /// The values are explicit so that process exit codes stay fixed when members are added. 0
    /// means success, as process exit codes conventionally do.
    /// </summary>
    public enum AutoloaderExitCodes
    {
        Success = 0,
        ErrorOccurred = 1,
        AutoloaderUpdateNeeded = 2,
        AutoloaderRunning = 3,
        LoginFailed = 4,
        NoUpdatesNeeded = 5,
        Canceled = 6,
        InvalidCache = 7,
        ThrottlingDenial = 8,
        AutoloaderDisabled = 9
    }

    /// <summary>
    /// Each member is one bit so failures combine; PKFiles | ReportingDatabase is 4 + 16 = 20. All
    /// sets bits 0 to 30, so new members must stay at or below 1 &lt;&lt; 30.
    /// </summary>
    [Flags]
    public enum AutoloaderSectionsThatCanFail
    {
        None = 0,                   // Something has cause the Autoloader to stop running.
        ConfiguratorFiles = 1,      // One or more of the configurators did not properly install.
        ApplicationFiles = 1 << 1,
        PKFiles = 1 << 2,           // PK data did not update.
        CenterpointDatabase = 1 << 3,
        ReportingDatabase = 1 << 4, // Reporting data base did not update.
        DBIntegrationDatabases = 1 << 5, // One or more of the Database Intergration databases did not update.
        SQLToAccessDatabases = 1 << 6,
        BrandedDatabases = 1 << 7,  // One or more of the Branded databases did not update.
        AdditionalFiles = 1 << 8,
        ManifestSpecifiedConfigurators = 1 << 9,    // One or more of the configurators not associated with a company did not install properly.
        ApplicationInstalls = 1 << 10,
        PKVendorClientDatabases = 1 << 11,           // Some PK extras vendor client database did not update.
        VersionedZipFiles = 1 << 12,
        CentralizedFilteringRules = 1 << 13,
        All = Int32.MaxValue        // Everything is a failure.
    };

    /// <summary>
    /// Numbered from 1 in order. A new member takes the next number.
    /// </summary>
    public enum AutoloaderServicesVersion
    {
        Base = 1,
        InitialChanges = 2,
        PKInformationPerformanceChanges = 3,
        UpdateLoggingChanges = 4,
        OptionalPKVendorClientDatabases = 5,
        DotNetFrameworkInstallChanges = 6,
        AlwaysReportCacheRole = 7,
        ObtainLocalizations = 8,
        UTF8WithBOMInsteadOfDefaultEncoding = 9
    }
}
