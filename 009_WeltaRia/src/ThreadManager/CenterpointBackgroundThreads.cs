/*
 * Flag set naming background jobs. Each member is a distinct power of two, so jobs combine with
 * bitwise OR and are tested with AND. Empty is an alias of None, both zero, meaning no job is
 * selected.
 */
using System;

namespace WeltaRia.ThreadManager
{
    [Flags]
    public enum CenterpointBackgroundThreads
    {
        None = 0,
        // Form1 tests the flags against Empty: no flag set, the same as None.
        Empty = None,
        Preload = 1,
        PKCache = 2,
        DownloadMessages = 4,
        UploadQuotes = 8,
        CacheQuotes = 16,
        DeleteLocalQuotes = 32,
        ProcessMessages = 64,
        DisplayUnreadMessageCount = 128,
        TerminalServicesMaintenanceWatcher = 256,
        PerformanceData = 512,
        NetworkMonitor = 1024,
        ApplicationVersionMonitor = 2048,
        ApplicationTraining = 4096,
        LogTerminalSessionInfo = 8192,
        DisplayQuote = 16384,
        CatalogVersionMonitor = 32768,
        LoadTranslationsData = 65536,
        LocalSynchronizationMonitor = 131072
    }
}
