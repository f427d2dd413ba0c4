// Completion delegates and event arguments of the sAutoloader web-service proxy's asynchronous calls, in the form the
// proxy generator gives them, and the SOAP header class that carries the session ID (the proxy's generated
// reference file that held them is missing).
namespace ZALDETIA.RemoteDataAccess.sAutoloader {
    using System;
    using System.ComponentModel;

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class ZALDETIASoapHeader : System.Web.Services.Protocols.SoapHeader {
        /// <summary>
        /// As a SoapHeader subclass, an instance is serialized by the XmlSerializer into the SOAP
        /// envelope's Header element, and this public field becomes a child element named SessionID
        /// in the class's XML namespace. A null value leaves that element out of the header rather
        /// than sending it empty.
        /// </summary>
        public string SessionID;
    }

    /// <summary>
    /// Completion delegates come in two shapes. Those typed with their own XCompletedEventArgs
    /// class, like this one, pair by name with the class declared on the next line. Renaming either
    /// side means changing the delegate signature and any completion method that constructs the
    /// arguments.
    /// </summary>
    public delegate void AddDownloadInfoCompletedEventHandler(object sender, AddDownloadInfoCompletedEventArgs e);
    /// <summary>
    /// The constructor is internal, so only code in this assembly can create these arguments. Its
    /// parameter order (results, exception, cancelled, userState) mirrors the Results, Error,
    /// Cancelled and UserState values of an InvokeCompletedEventArgs. The base class stores only
    /// the last three, so handlers read e.Error, e.Cancelled and e.UserState.
    /// </summary>
    public class AddDownloadInfoCompletedEventArgs : AsyncCompletedEventArgs { internal AddDownloadInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void AddMachineInfoCompletedEventHandler(object sender, AddMachineInfoCompletedEventArgs e);
    public class AddMachineInfoCompletedEventArgs : AsyncCompletedEventArgs { internal AddMachineInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void AddMachineInfo2CompletedEventHandler(object sender, AddMachineInfo2CompletedEventArgs e);
    public class AddMachineInfo2CompletedEventArgs : AsyncCompletedEventArgs { internal AddMachineInfo2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Delegates typed with the plain AsyncCompletedEventArgs carry no operation-specific class. A
    /// handler learns only whether the call failed (Error not null), whether it was cancelled, and
    /// which userState started it.
    /// </summary>
    public delegate void AreFilesExistCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The name pairs with the arguments class on the next line. The delegate's parameter type must
    /// stay exactly that class, or any code constructing it and invoking the delegate will no
    /// longer compile.
    /// </summary>
    public delegate void AutoloaderUpdaterGetFileChunkNCompress3CompletedEventHandler(object sender, AutoloaderUpdaterGetFileChunkNCompress3CompletedEventArgs e);
    /// <summary>
    /// Like every derived class here, this adds no members beyond the constructor. A handler sees
    /// exactly what AsyncCompletedEventArgs exposes, and the class type serves only to tell
    /// completions of different operations apart.
    /// </summary>
    public class AutoloaderUpdaterGetFileChunkNCompress3CompletedEventArgs : AsyncCompletedEventArgs { internal AutoloaderUpdaterGetFileChunkNCompress3CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void AutoloaderUpdaterGetTotalFileChunkCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void BandwidthTestCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Completion delegates with a dedicated arguments class are declared in the same two-line
    /// pattern: delegate first, then the class named after it.
    /// </summary>
    public delegate void CanAutoloaderDownloadCompletedEventHandler(object sender, CanAutoloaderDownloadCompletedEventArgs e);
    public class CanAutoloaderDownloadCompletedEventArgs : AsyncCompletedEventArgs { internal CanAutoloaderDownloadCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void CanAutoloaderDownloadImprovedCompletedEventHandler(object sender, CanAutoloaderDownloadImprovedCompletedEventArgs e);
    public class CanAutoloaderDownloadImprovedCompletedEventArgs : AsyncCompletedEventArgs { internal CanAutoloaderDownloadImprovedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void CheckBrandedDatabaseUpdateCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void CheckDatabaseUpdateCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void CheckSqlToAccessUpdateCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void CheckSqlToAccessUpdate2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DoesDotNetVersionExistCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DownloadListOfApplicationInstallsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void FilesCountCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The numbered variants (2, 3) each get their own delegate and arguments class. A handler
    /// written for GetAllRelatedVersions cannot subscribe to GetAllRelatedVersions2 even though the
    /// shapes are identical, because delegate types with matching signatures are still distinct and
    /// not convertible.
    /// </summary>
    public delegate void GetAllRelatedVersionsCompletedEventHandler(object sender, GetAllRelatedVersionsCompletedEventArgs e);
    public class GetAllRelatedVersionsCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllRelatedVersionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetAllRelatedVersions2CompletedEventHandler(object sender, GetAllRelatedVersions2CompletedEventArgs e);
    public class GetAllRelatedVersions2CompletedEventArgs : AsyncCompletedEventArgs { internal GetAllRelatedVersions2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetAllRelatedVersions3CompletedEventHandler(object sender, GetAllRelatedVersions3CompletedEventArgs e);
    public class GetAllRelatedVersions3CompletedEventArgs : AsyncCompletedEventArgs { internal GetAllRelatedVersions3CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetApplicationNameCompletedEventHandler(object sender, GetApplicationNameCompletedEventArgs e);
    public class GetApplicationNameCompletedEventArgs : AsyncCompletedEventArgs { internal GetApplicationNameCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetAuthenticationTicketCompletedEventHandler(object sender, GetAuthenticationTicketCompletedEventArgs e);
    public class GetAuthenticationTicketCompletedEventArgs : AsyncCompletedEventArgs { internal GetAuthenticationTicketCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Plain-argument delegates such as this one can be invoked with a freshly built
    /// AsyncCompletedEventArgs, as OnIsAliveOperationCompleted does. No extra class has to be kept
    /// in step.
    /// </summary>
    public delegate void GetAutoloaderFileChunkCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAutoloaderFileSizeCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAutoloaderThrottleClientExceptionsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAutoloaderThrottleRecordCountCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAutoloaderThrottleSettingsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetBrandVersionsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetClientsForUserCompletedEventHandler(object sender, GetClientsForUserCompletedEventArgs e);
    public class GetClientsForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientsForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetCurrentCenterpointDBVersionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Sender is passed as object, so a handler that needs the proxy has to cast it back to
    /// AutoloaderServices. The completion method for IsAlive passes this, the proxy instance, as
    /// sender.
    /// </summary>
    public delegate void GetCurrentConfiguratorPKInformationCompletedEventHandler(object sender, GetCurrentConfiguratorPKInformationCompletedEventArgs e);
    public class GetCurrentConfiguratorPKInformationCompletedEventArgs : AsyncCompletedEventArgs { internal GetCurrentConfiguratorPKInformationCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetCurrentConfiguratorVersionCompletedEventHandler(object sender, GetCurrentConfiguratorVersionCompletedEventArgs e);
    public class GetCurrentConfiguratorVersionCompletedEventArgs : AsyncCompletedEventArgs { internal GetCurrentConfiguratorVersionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetCurrentPKVersionCompletedEventHandler(object sender, GetCurrentPKVersionCompletedEventArgs e);
    public class GetCurrentPKVersionCompletedEventArgs : AsyncCompletedEventArgs { internal GetCurrentPKVersionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetCurrentPKVersion2CompletedEventHandler(object sender, GetCurrentPKVersion2CompletedEventArgs e);
    public class GetCurrentPKVersion2CompletedEventArgs : AsyncCompletedEventArgs { internal GetCurrentPKVersion2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetCurrentPKVersionForBrandsCompletedEventHandler(object sender, GetCurrentPKVersionForBrandsCompletedEventArgs e);
    public class GetCurrentPKVersionForBrandsCompletedEventArgs : AsyncCompletedEventArgs { internal GetCurrentPKVersionForBrandsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetCurrentReportingDBVersionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetCurrentTransformationPKInformationCompletedEventHandler(object sender, GetCurrentTransformationPKInformationCompletedEventArgs e);
    public class GetCurrentTransformationPKInformationCompletedEventArgs : AsyncCompletedEventArgs { internal GetCurrentTransformationPKInformationCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetCustomDBLastUpdateCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetCustomDBLastUpdateForMachineCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetDotNetFrameworkVersionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// A handler for this delegate should check e.Error before acting, because a failed call is
    /// reported through the same event as a successful one, with Error set.
    /// </summary>
    public delegate void GetFileCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetFileChunkCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetFileChunkForApplicationInstallCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetFileChunkForDotNetFrameWorkCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetFileChunkNCompressCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetFileChunkNCompress2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This delegate takes the derived class from the next line, while the unnumbered chunk
    /// variants above it take the plain base class. The two kinds of handler are not
    /// interchangeable.
    /// </summary>
    public delegate void GetFileChunkNCompress3CompletedEventHandler(object sender, GetFileChunkNCompress3CompletedEventArgs e);
    public class GetFileChunkNCompress3CompletedEventArgs : AsyncCompletedEventArgs { internal GetFileChunkNCompress3CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetFileChunkNZipCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetFileSizeCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetListOfAllowablePKCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The delegate and class here follow the same naming contract: the prefix before
    /// CompletedEventHandler and before CompletedEventArgs must be identical for the pairing to be
    /// recognised by readers and by the completion code.
    /// </summary>
    public delegate void GetListOfAutoloaderFilesCompletedEventHandler(object sender, GetListOfAutoloaderFilesCompletedEventArgs e);
    public class GetListOfAutoloaderFilesCompletedEventArgs : AsyncCompletedEventArgs { internal GetListOfAutoloaderFilesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetListOfAutoloaderFilesWithVersionsCompletedEventHandler(object sender, GetListOfAutoloaderFilesWithVersionsCompletedEventArgs e);
    public class GetListOfAutoloaderFilesWithVersionsCompletedEventArgs : AsyncCompletedEventArgs { internal GetListOfAutoloaderFilesWithVersionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetListOfXMLRowUpdatesCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetPKDLLListCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetPKSizeCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Each of GetPKVersion, GetPKVersion2 and GetPKVersionInformation has its own delegate and
    /// arguments type. Subscribers must pick the one matching the operation they started.
    /// </summary>
    public delegate void GetPKVersionCompletedEventHandler(object sender, GetPKVersionCompletedEventArgs e);
    public class GetPKVersionCompletedEventArgs : AsyncCompletedEventArgs { internal GetPKVersionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetPKVersion2CompletedEventHandler(object sender, GetPKVersion2CompletedEventArgs e);
    public class GetPKVersion2CompletedEventArgs : AsyncCompletedEventArgs { internal GetPKVersion2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetPKVersionInformationCompletedEventHandler(object sender, GetPKVersionInformationCompletedEventArgs e);
    public class GetPKVersionInformationCompletedEventArgs : AsyncCompletedEventArgs { internal GetPKVersionInformationCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetReportingDBPasswordCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetReportingDBVersionAndPKVendorsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetRequiredDotNetVersionsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// GetServerConfigurator, GetServerConfiguratorManifest and GetServerConfigurators are three
    /// separate delegate types despite the shared prefix. Their arguments classes cannot be
    /// substituted for one another.
    /// </summary>
    public delegate void GetServerConfiguratorCompletedEventHandler(object sender, GetServerConfiguratorCompletedEventArgs e);
    public class GetServerConfiguratorCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerConfiguratorCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetServerConfiguratorManifestCompletedEventHandler(object sender, GetServerConfiguratorManifestCompletedEventArgs e);
    public class GetServerConfiguratorManifestCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerConfiguratorManifestCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetServerConfiguratorsCompletedEventHandler(object sender, GetServerConfiguratorsCompletedEventArgs e);
    public class GetServerConfiguratorsCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerConfiguratorsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetServerManifestCompletedEventHandler(object sender, GetServerManifestCompletedEventArgs e);
    public class GetServerManifestCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerManifestCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetServerManifestForUserCompletedEventHandler(object sender, GetServerManifestForUserCompletedEventArgs e);
    public class GetServerManifestForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerManifestForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetServerPKManifestCompletedEventHandler(object sender, GetServerPKManifestCompletedEventArgs e);
    public class GetServerPKManifestCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerPKManifestCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetServerUnzippedPKManifestCompletedEventHandler(object sender, GetServerUnzippedPKManifestCompletedEventArgs e);
    public class GetServerUnzippedPKManifestCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerUnzippedPKManifestCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetServerZippedManifestCompletedEventHandler(object sender, GetServerZippedManifestCompletedEventArgs e);
    public class GetServerZippedManifestCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerZippedManifestCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetServerZippedPKManifestCompletedEventHandler(object sender, GetServerZippedPKManifestCompletedEventArgs e);
    public class GetServerZippedPKManifestCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerZippedPKManifestCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetServerZippedPKPatchManifestCompletedEventHandler(object sender, GetServerZippedPKPatchManifestCompletedEventArgs e);
    public class GetServerZippedPKPatchManifestCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerZippedPKPatchManifestCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetSqlToAccessFileFileChunkNZip2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetSqlToAccessIncrementalUpdateChunkNZip2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetSqlToAccessIncrementalUpdateNoChunkNZipCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetTotalFileChunkCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Here the 2 variant takes a derived arguments class, unlike GetTotalFileChunk on the line
    /// above it, which takes the base class.
    /// </summary>
    public delegate void GetTotalFileChunk2CompletedEventHandler(object sender, GetTotalFileChunk2CompletedEventArgs e);
    public class GetTotalFileChunk2CompletedEventArgs : AsyncCompletedEventArgs { internal GetTotalFileChunk2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Handlers for this and the other plain-argument delegates may be handed any
    /// AsyncCompletedEventArgs. Code should not cast e to a derived class.
    /// </summary>
    public delegate void GetTotalFileChunkForSQLToAccess2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetTotalFileChunksForDotNetFrameWorkCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetUserPermissionListCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetUserSettingsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetVersionIDCompletedEventHandler(object sender, GetVersionIDCompletedEventArgs e);
    public class GetVersionIDCompletedEventArgs : AsyncCompletedEventArgs { internal GetVersionIDCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetVersionID2CompletedEventHandler(object sender, GetVersionID2CompletedEventArgs e);
    public class GetVersionID2CompletedEventArgs : AsyncCompletedEventArgs { internal GetVersionID2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetXMLRowUpdatesCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void InsertAutoloaderServerSideRecordsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void InsertAutoloaderSessionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void InsertOrUpdateAutoloaderThrottleRecordCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The signature matches the call in OnIsAliveOperationCompleted, which passes the proxy as
    /// sender and a base AsyncCompletedEventArgs built from the raw invoke result.
    /// </summary>
    public delegate void IsAliveCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void IsFileExistCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// If e.Cancelled is true, the inherited base class treats the operation as not finished
    /// normally, alongside Error. Handlers should check both before relying on the outcome.
    /// </summary>
    public delegate void IsLoggedInRemotelyCompletedEventHandler(object sender, IsLoggedInRemotelyCompletedEventArgs e);
    public class IsLoggedInRemotelyCompletedEventArgs : AsyncCompletedEventArgs { internal IsLoggedInRemotelyCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void IsUserInternalCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void SaveAutoLoaderUpdateLoggingCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void SetCustomDBLastUpdateCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void SetCustomDBLastUpdateForMachineCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void UpdateAutoloaderSessionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Declared last in the sorted list. New operations keep the alphabetical order so each
    /// delegate stays next to its arguments class.
    /// </summary>
    public delegate void UpdateMachinesAutoloaderLastStartedCompletedEventHandler(object sender, UpdateMachinesAutoloaderLastStartedCompletedEventArgs e);
    /// <summary>
    /// As with the other derived classes, Error, Cancelled and UserState come from the base
    /// constructor call, and the class adds no members of its own.
    /// </summary>
    public class UpdateMachinesAutoloaderLastStartedCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateMachinesAutoloaderLastStartedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }

    public partial class AutoloaderServices {

        private bool IsLocalFileSystemWebService(string url) {
            // A null or empty URL is answered with false before parsing, because constructing a
            // System.Uri from null throws and from an empty string fails to parse.
            if (((url == null) || (url == string.Empty))) {
                return false;
            }
            // System.Uri throws UriFormatException for a relative or malformed string, so such
            // input escapes as an exception rather than returning false.
            System.Uri wsUri = new System.Uri(url);
            // Uri.Port yields the scheme's default port when none is written, so an address that
            // omits the port is judged by that default (80 for http, 443 for https). Both checks
            // must hold; the host comparison is ordinal and ignores case, so "LOCALHOST" also
            // matches.
            if (((wsUri.Port >= 1024) && (string.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) == 0))) {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Starts the IsAlive call without blocking. userState is carried through unchanged and
        /// comes back as e.UserState in the IsAliveCompleted event, letting the caller tell
        /// overlapping calls apart. The method returns before the call completes, and the outcome,
        /// including any error, arrives only through the event.
        /// </summary>
        public void IsAliveAsync(object userState) {
            // The callback delegate is created on the first call and kept in the field, so later
            // calls reuse the same instance instead of allocating a new one each time.
            if ((this.IsAliveOperationCompleted == null)) {
                this.IsAliveOperationCompleted = new System.Threading.SendOrPostCallback(this.OnIsAliveOperationCompleted);
            }
            // "IsAlive" names the web method to invoke, and the empty array means it is sent with
            // no parameters. InvokeAsync routes completion through the SendOrPostCallback built
            // above, which it posts to the synchronization context captured when the call began.
            // On a UI thread, the handler therefore runs back on that thread.
            this.InvokeAsync("IsAlive", new object[0], this.IsAliveOperationCompleted, userState);
        }

        /// <summary>
        /// Runs when an IsAlive call finishes, and turns the framework's completion object into the
        /// public IsAliveCompleted event. When no handler is subscribed, the outcome is dropped and
        /// nothing is raised.
        /// </summary>
        private void OnIsAliveOperationCompleted(object arg) {
            if ((this.IsAliveCompleted != null)) {
                // The argument arrives as object through SendOrPostCallback, and the invoke
                // machinery supplies an InvokeCompletedEventArgs. The cast recovers its Error,
                // Cancelled and UserState.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Only Error, Cancelled and UserState are copied into a base
                // AsyncCompletedEventArgs, matching the IsAliveCompletedEventHandler signature.
                // The proxy itself is passed as sender.
                this.IsAliveCompleted(this, new AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }
}
