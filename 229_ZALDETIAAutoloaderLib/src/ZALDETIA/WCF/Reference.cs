/*
 * Declares the WCF service contract a client uses to call the autoloader service, plus a small set
 * of constant names for a custom SOAP message header. A caller opens a channel or proxy typed to
 * IAutoloaderServicesWCF and invokes its methods. Each call is serialized into a request message
 * carrying that operation's explicit Action, and the reply is matched by its ReplyAction. Because
 * no operation sets IsOneWay, every call waits for a reply, including the ones declared void.
 * Results come back through the return value, usually an AutoloaderLib.AutoloaderReturnCode, and
 * through ref and out parameters read from the reply body. The interface holds no state between
 * calls.
 */
namespace ZALDETIA.WCF {
    /// <summary>
    /// Has no access modifier, so the class is internal and these names can only be used inside
    /// this assembly; as consts, each value is substituted into every use at compile time.
    /// </summary>
    static class ZALDETIAHeaderNames {
        
        /// <summary>
        /// Local name of the header element. A SOAP header is identified by local name and
        /// namespace together, so the element is only recognised where both parts match on the
        /// sending and receiving sides.
        /// </summary>
        public const string Name = "ZALDETIAHeader";
        
        /// <summary>
        /// Namespace that pairs with Name to form the header's qualified name; the URI serves only
        /// as an identifier and is never contacted.
        /// </summary>
        public const string Namespace = "http://FENMERO/ZALDETIAHeader";
        
        /// <summary>
        /// Name under which a session ID value is carried, kept as a constant so writer and reader
        /// cannot drift apart through a typo.
        /// </summary>
        public const string SessionIDName = "SessionID";
        
        /// <summary>
        /// A second session identifier name, distinct from SessionIDName, so the two values can
        /// travel side by side without colliding.
        /// </summary>
        public const string FENMEROSessionIDName = "FENMEROSessionID";
    }
    
    /// <summary>
    /// Client and service must declare the same contract namespace. Every Action below is written
    /// out in full, so renaming a C# method leaves its action unchanged, but the body's wrapper
    /// element names still derive from the method name and would change.
    /// </summary>
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://FENMERO")]
    public interface IAutoloaderServicesWCF {
        
        /// <summary>
        /// The ref string is serialized into the request and replaced from the reply, so text
        /// travels in both directions, while size is sent outbound only.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/BandwidthTest", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/BandwidthTestResponse")]
        void BandwidthTest(int size, ref string outputString);
        
        /// <summary>
        /// The out string is not sent in the request and is filled only from the reply; userID is
        /// the only input.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/DownloadListOfApplicationInstalls", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/DownloadListOfApplicationInstallsResponse")]
        AutoloaderLib.AutoloaderReturnCode DownloadListOfApplicationInstalls(out string installs, System.Guid userID);
        
        /// <summary>
        /// The ReplyAction literal is split with +; constant strings are joined at compile time, so
        /// the attribute receives one unbroken action identical to the unsplit text.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/DownloadListOfLocalizationDBEntries", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/DownloadListOfLocalizationDBEntriesRespons" +
            "e")]
        AutoloaderLib.AutoloaderReturnCode DownloadListOfLocalizationDBEntries(out string localizations);
        
        /// <summary>
        /// Returns data only through the out string. GetRequiredDotNetVersions2 has the identical
        /// signature, so the service tells the two apart by action alone.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetRequiredDotNetVersions", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetRequiredDotNetVersionsResponse")]
        AutoloaderLib.AutoloaderReturnCode GetRequiredDotNetVersions(out string VersionData);
        
        /// <summary>
        /// Shares its parameter list with GetRequiredDotNetVersions; giving both the same Action
        /// would make WCF reject the contract when it is loaded, since actions must be unique.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetRequiredDotNetVersions2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetRequiredDotNetVersions2Response")]
        AutoloaderLib.AutoloaderReturnCode GetRequiredDotNetVersions2(out string VersionData);
        
        /// <summary>
        /// Returns a plain string with no AutoloaderReturnCode. A problem on the service side can
        /// reach the caller only through the string itself or as a fault or communication exception
        /// thrown by the call.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetFileChunkForApplicationInstall", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetFileChunkForApplicationInstallResponse")]
        string GetFileChunkForApplicationInstall(int primaryKey, int chunk);
        
        /// <summary>
        /// A bare bool cannot separate a negative answer from a failed call except through an
        /// exception.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/CanAutoloaderDownload", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/CanAutoloaderDownloadResponse")]
        bool CanAutoloaderDownload();
        
        /// <summary>
        /// Moves the answer into an out bool and returns an AutoloaderReturnCode, so a caller can
        /// read the code before relying on canAutoload.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/CanAutoloaderDownloadImproved", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/CanAutoloaderDownloadImprovedResponse")]
        AutoloaderLib.AutoloaderReturnCode CanAutoloaderDownloadImproved(out bool canAutoload);
        
        /// <summary>
        /// RelatedVersions is a ref string here, an int[] and a List&lt;Guid&gt; in the next two
        /// operations. Each has its own action and wire shape. PKVersions and BrandsToCheck go
        /// outbound only.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetAllRelatedVersions3", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetAllRelatedVersions3Response")]
        AutoloaderLib.AutoloaderReturnCode GetAllRelatedVersions3(ref string RelatedVersions, int[] PKVersions, System.Guid ConfiguratorID, bool RetrieveVersionIDs, int[] BrandsToCheck);
        
        /// <summary>
        /// The ref int[] is serialized into the request as well as read back, so whatever array the
        /// caller holds is transmitted even when only the result is wanted.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetAllRelatedVersions", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetAllRelatedVersionsResponse")]
        AutoloaderLib.AutoloaderReturnCode GetAllRelatedVersions(ref int[] RelatedVersions, int RootPKVersion, System.Guid ConfiguratorID);
        
        /// <summary>
        /// List&lt;Guid&gt; parameters travel as repeated elements, so the service sees a sequence
        /// rather than a particular collection type. VersionsToCheck is sent only; RelatedVersions
        /// goes both ways.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetAllRelatedVersions2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetAllRelatedVersions2Response")]
        AutoloaderLib.AutoloaderReturnCode GetAllRelatedVersions2(ref System.Collections.Generic.List<System.Guid> RelatedVersions, System.Collections.Generic.List<System.Guid> VersionsToCheck, System.Guid ConfiguratorID);
        
        /// <summary>
        /// Takes no arguments; the request carries only the action plus whatever headers or tokens
        /// the binding adds.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/IsLoggedInRemotely", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/IsLoggedInRemotelyResponse")]
        bool IsLoggedInRemotely();
        
        /// <summary>
        /// Because serverManifest is ref, the caller's current string is sent with the request
        /// before the reply's value replaces it.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetServerManifest", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetServerManifestResponse")]
        AutoloaderLib.AutoloaderReturnCode GetServerManifest(ref string serverManifest);
        
        /// <summary>
        /// Adds a fileName input to the manifest call's ref-string shape; the two calls are
        /// dispatched separately by their actions.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetServerZippedManifest", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetServerZippedManifestResponse")]
        AutoloaderLib.AutoloaderReturnCode GetServerZippedManifest(ref string serverManifest, string fileName);
        
        /// <summary>
        /// Returns manifest, configuratorPath and configuratorVersionID through ref parameters.
        /// configuratorID is a string here, unlike the Guid used by most other operations, so a
        /// caller holding a Guid must convert it to text first.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetServerConfiguratorManifest", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetServerConfiguratorManifestResponse")]
        AutoloaderLib.AutoloaderReturnCode GetServerConfiguratorManifest(ref string manifest, ref string configuratorPath, ref System.Guid configuratorVersionID, string configuratorID, int configuratorVersion, int pkVersion);
        
        /// <summary>
        /// configuratorVersion comes before configuratorID here, the reverse of
        /// GetServerConfiguratorManifest. Because the swapped arguments differ in type (int and
        /// string), a positional mix-up fails at compile time.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetServerPKManifest", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetServerPKManifestResponse")]
        AutoloaderLib.AutoloaderReturnCode GetServerPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion);
        
        /// <summary>
        /// This operation and the next two share one parameter list ending in sBrand and one
        /// ref-string output; only the Action decides which service operation runs.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetServerUnzippedPKManifest", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetServerUnzippedPKManifestResponse")]
        AutoloaderLib.AutoloaderReturnCode GetServerUnzippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand);
        
        /// <summary>
        /// Same shape as its neighbours. Passing arguments meant for a sibling call compiles
        /// cleanly, so only the method name keeps the right action.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetServerZippedPKPatchManifest", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetServerZippedPKPatchManifestResponse")]
        AutoloaderLib.AutoloaderReturnCode GetServerZippedPKPatchManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand);
        
        /// <summary>
        /// GetServerPKManifest lacks the trailing sBrand argument, which is the only parameter
        /// difference between it and this call.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetServerZippedPKManifest", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetServerZippedPKManifestResponse")]
        AutoloaderLib.AutoloaderReturnCode GetServerZippedPKManifest(ref string serverPKManifest, int configuratorVersion, string configuratorID, int pkVersion, string sBrand);
        
        /// <summary>
        /// Five ref values come back and three inputs go out. Whatever array the caller holds in
        /// UserBrands is serialized into the request too. CheckTestPK, ConfiguratorID and UserID
        /// travel outbound only.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetCurrentConfiguratorPKInformation", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetCurrentConfiguratorPKInformationResponse")]
        AutoloaderLib.AutoloaderReturnCode GetCurrentConfiguratorPKInformation(ref int configuratorVersion, ref string workingPath, ref int pkVersion, ref bool UserHasAccessToAllBrands, ref int[] UserBrands, System.Guid ConfiguratorID, System.Guid UserID, bool CheckTestPK);
        
        /// <summary>
        /// The whole exchange is a single ref string with no other inputs, so the request body
        /// carries whatever the caller's variable currently holds.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetCurrentTransformationPKInformation", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetCurrentTransformationPKInformationResponse")]
        AutoloaderLib.AutoloaderReturnCode GetCurrentTransformationPKInformation(ref string SerializedSynchronizedPKBrandVersionInfoList);
        
        /// <summary>
        /// Returns configuratorVersion and workingPath through ref; the two Guids go out only.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetCurrentConfiguratorVersion", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetCurrentConfiguratorVersionResponse")]
        AutoloaderLib.AutoloaderReturnCode GetCurrentConfiguratorVersion(ref int configuratorVersion, ref string workingPath, System.Guid configuratorID, System.Guid UserID);
        
        /// <summary>
        /// CheckTestPK is the only flag. GetCurrentPKVersion2 adds CheckServerPK, and
        /// GetCurrentPKVersionForBrands replaces the flags with a brandList string.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetCurrentPKVersion", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetCurrentPKVersionResponse")]
        AutoloaderLib.AutoloaderReturnCode GetCurrentPKVersion(ref int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK);
        
        /// <summary>
        /// Same parameters as GetCurrentPKVersion plus CheckServerPK. Each is its own action, so
        /// the two are dispatched independently.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetCurrentPKVersion2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetCurrentPKVersion2Response")]
        AutoloaderLib.AutoloaderReturnCode GetCurrentPKVersion2(ref int pkVersion, System.Guid configuratorID, System.Guid UserID, bool CheckTestPK, bool CheckServerPK);
        
        /// <summary>
        /// brandList is a single string rather than an array, so any separator between brands is
        /// agreed by caller and service rather than fixed by the contract.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetCurrentPKVersionForBrands", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetCurrentPKVersionForBrandsResponse")]
        AutoloaderLib.AutoloaderReturnCode GetCurrentPKVersionForBrands(ref int pkVersion, string brandList, System.Guid configuratorID, System.Guid UserID);
        
        /// <summary>
        /// versionID is the only pure input. The other six parameters are ref and are read back
        /// from the reply, including the ints LocalDataAccessType and PKType, whose allowed values
        /// the contract does not constrain.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetPKVersion", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetPKVersionResponse")]
        AutoloaderLib.AutoloaderReturnCode GetPKVersion(ref System.Guid configuratorID, ref string workingPath, ref int configuratorVersion, ref int pkVersion, System.Guid versionID, ref int LocalDataAccessType, ref int PKType);
        
        /// <summary>
        /// Takes only versionID and returns a single ref string in place of GetPKVersion's six ref
        /// values.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetPKVersion2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetPKVersion2Response")]
        AutoloaderLib.AutoloaderReturnCode GetPKVersion2(ref string VersionXML, System.Guid versionID);
        
        /// <summary>
        /// Runs the opposite way to GetPKVersion in its parameters: configuratorID,
        /// configuratorVersion and pkVersion go in, while versionID and workingPath come back,
        /// along with the two ref ints.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetVersionID", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetVersionIDResponse")]
        AutoloaderLib.AutoloaderReturnCode GetVersionID(ref System.Guid versionID, ref string workingPath, System.Guid configuratorID, int configuratorVersion, int pkVersion, ref int LocalDataAccessType, ref int PKType);
        
        /// <summary>
        /// Returns four ref strings for one configurator, configurator version and PK number
        /// triple; all three inputs go out only.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetVersionID2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetVersionID2Response")]
        AutoloaderLib.AutoloaderReturnCode GetVersionID2(System.Guid configuratorID, int configuratorVersion, int pkVersion, ref string VersionXML, ref string PKDLLListXML, ref string PKDLLVersionsXML, ref string PKDependenciesXML);
        
        /// <summary>
        /// Parameter list identical to GetVersionID2, so the compiler cannot catch a call made to
        /// the wrong one; only the action differs on the wire.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetVersionID3", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetVersionID3Response")]
        AutoloaderLib.AutoloaderReturnCode GetVersionID3(System.Guid configuratorID, int configuratorVersion, int pkVersion, ref string VersionXML, ref string PKDLLListXML, ref string PKDLLVersionsXML, ref string PKDependenciesXML);
        
        /// <summary>
        /// Input and output are opaque strings, so any structure they carry lives in the text and
        /// is invisible to the contract.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetPKVersionInformation", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetPKVersionInformationResponse")]
        AutoloaderLib.AutoloaderReturnCode GetPKVersionInformation(string InputParams, ref string OutputParams);
        
        /// <summary>
        /// Same string-in, ref-string-out shape as GetPKVersionInformation under its own action.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetPKDLLList", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetPKDLLListResponse")]
        AutoloaderLib.AutoloaderReturnCode GetPKDLLList(string InputParams, ref string OutputParams);
        
        /// <summary>
        /// Identical in signature to GetPKDLLList; the two are distinguished only by action.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetPKDLLList2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetPKDLLList2Response")]
        AutoloaderLib.AutoloaderReturnCode GetPKDLLList2(string InputParams, ref string OutputParams);
        
        /// <summary>
        /// Both the input and output are serialized strings; only serializedPKTargetOutParams is
        /// read back.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetCacheManagerPKTargets", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetCacheManagerPKTargetsResponse")]
        AutoloaderLib.AutoloaderReturnCode GetCacheManagerPKTargets(string serializedPKTargetInParams, ref string serializedPKTargetOutParams);
        
        /// <summary>
        /// zipFileNames is one string, so any list format is agreed outside the contract.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetImageReleaseVersions", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetImageReleaseVersionsResponse")]
        AutoloaderLib.AutoloaderReturnCode GetImageReleaseVersions(string zipFileNames, ref string serializedImageReleaseMappingList);
        
        /// <summary>
        /// Sends two DateTime values through the data contract serializer, which records whether
        /// each is UTC, local or unspecified, so the service sees the Kind the caller set.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/WriteCacheManagerSessionData", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/WriteCacheManagerSessionDataResponse")]
        AutoloaderLib.AutoloaderReturnCode WriteCacheManagerSessionData(System.DateTime startTime, System.DateTime endTime, System.Guid userID, System.Guid machineID, string cachePath);
        
        /// <summary>
        /// Output is a single ref string; the configurator Guid, PK number and user Guid go out
        /// only.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetBrandVersions", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetBrandVersionsResponse")]
        AutoloaderLib.AutoloaderReturnCode GetBrandVersions(ref string sBrandVersionsSerial, System.Guid gConfiguratorID, int iPKVersion, System.Guid gUserID);
        
        /// <summary>
        /// Because dbVersion is ref, the caller's current value is transmitted as well as replaced.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetCurrentCenterpointDBVersion", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetCurrentCenterpointDBVersionResponse")]
        AutoloaderLib.AutoloaderReturnCode GetCurrentCenterpointDBVersion(ref int dbVersion);
        
        /// <summary>
        /// Both action strings are split across lines and joined at compile time. SerializedOutput
        /// is out, so it is never sent and is filled only from the reply.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetAdditionalInformationNeededForManifestProcessi" +
            "ng", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetAdditionalInformationNeededForManifestProce" +
            "ssingResponse")]
        AutoloaderLib.AutoloaderReturnCode GetAdditionalInformationNeededForManifestProcessing(string SerializedInput, out string SerializedOutput);
        
        /// <summary>
        /// Declared void with two AutoloaderReturnCode ref parameters, each placed beside the value
        /// it accompanies, so the call has no single overall status.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetReportingDBVersionAndPKVendors", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetReportingDBVersionAndPKVendorsResponse")]
        void GetReportingDBVersionAndPKVendors(ref AutoloaderLib.AutoloaderReturnCode reportingReturnCode, ref int reportingVersion, ref AutoloaderLib.AutoloaderReturnCode vendorReturnCode, ref string[] vendorBackendNames);
        
        /// <summary>
        /// Same ref int shape as GetCurrentCenterpointDBVersion, dispatched under its own action.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetCurrentReportingDBVersion", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetCurrentReportingDBVersionResponse")]
        AutoloaderLib.AutoloaderReturnCode GetCurrentReportingDBVersion(ref int dbVersion);
        
        /// <summary>
        /// Password is out, so nothing goes out for it and the value arrives in the reply body; how
        /// it is protected in transit depends on the binding's security settings.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetReportingDBPassword", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetReportingDBPasswordResponse")]
        AutoloaderLib.AutoloaderReturnCode GetReportingDBPassword(out string Password);
        
        /// <summary>
        /// size is an int, so a size above int.MaxValue (2,147,483,647 bytes) cannot be represented
        /// by this contract.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetPKSize", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetPKSizeResponse")]
        AutoloaderLib.AutoloaderReturnCode GetPKSize(ref int size, string filename);
        
        /// <summary>
        /// Same ref int size and filename shape as GetPKSize, and the same int limit on reported
        /// sizes.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetFileSize", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetFileSizeResponse")]
        AutoloaderLib.AutoloaderReturnCode GetFileSize(ref int size, string filename);
        
        /// <summary>
        /// totalChunk is ref, so the caller's current value is sent along with filename.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetTotalFileChunk", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetTotalFileChunkResponse")]
        AutoloaderLib.AutoloaderReturnCode GetTotalFileChunk(ref int totalChunk, string filename);
        
        /// <summary>
        /// Same shape as GetTotalFileChunk under its own action; the AutoloaderUpdater prefix also
        /// marks the chunk call AutoloaderUpdaterGetFileChunkNCompress3.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/AutoloaderUpdaterGetTotalFileChunk", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/AutoloaderUpdaterGetTotalFileChunkResponse")]
        AutoloaderLib.AutoloaderReturnCode AutoloaderUpdaterGetTotalFileChunk(ref int totalChunk, string filename);
        
        /// <summary>
        /// Six inputs identify the data and two values come back: totalChunk by ref and Base64 by
        /// out. GetSqlToAccessFileFileChunkNZip2 takes the same identifying arguments and a Base64
        /// input of the same name and type.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetTotalFileChunkForSQLToAccess2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetTotalFileChunkForSQLToAccess2Response")]
        AutoloaderLib.AutoloaderReturnCode GetTotalFileChunkForSQLToAccess2(ref int totalChunk, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, string Version, out bool Base64);
        
        /// <summary>
        /// Returns the whole result as one string with no chunking and no return code.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetFile", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetFileResponse")]
        string GetFile(string fileName);
        
        /// <summary>
        /// offset and length are ints, capping addressable positions at int.MaxValue. Data is
        /// byte[], which text XML encodings carry as base64, so 3 bytes become 4 characters and the
        /// payload grows by about a third.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetFileChunk", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetFileChunkResponse")]
        AutoloaderLib.AutoloaderReturnCode GetFileChunk(string fileName, int offset, int length, out byte[] Data);
        
        /// <summary>
        /// Has no offset or length, so a single call returns whatever the service places in Data
        /// for that file name.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetFileChunkNZip", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetFileChunkNZipResponse")]
        AutoloaderLib.AutoloaderReturnCode GetFileChunkNZip(string fileName, out byte[] Data);
        
        /// <summary>
        /// Returns byte[] directly with no status code; ChunkNumber selects the piece, and the
        /// contract does not state whether numbering starts at 0 or 1.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetSqlToAccessFileFileChunkNZip2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetSqlToAccessFileFileChunkNZip2Response")]
        byte[] GetSqlToAccessFileFileChunkNZip2(string DatabaseName, string TableName, bool IsForInternalUser, System.Guid FilterRecord, string Version, int ChunkNumber, bool Base64);
        
        /// <summary>
        /// Keyed only by an int UpdateID and returned whole as a string.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetSqlToAccessIncrementalUpdateNoChunkNZip", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetSqlToAccessIncrementalUpdateNoChunkNZipResponse")]
        string GetSqlToAccessIncrementalUpdateNoChunkNZip(int UpdateID);
        
        /// <summary>
        /// Same chunked byte[] style as GetSqlToAccessFileFileChunkNZip2 but keyed by UpdateID
        /// instead of the table arguments.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetSqlToAccessIncrementalUpdateChunkNZip2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetSqlToAccessIncrementalUpdateChunkNZip2Response")]
        byte[] GetSqlToAccessIncrementalUpdateChunkNZip2(int UpdateID, int ChunkNumber, bool Base64);
        
        /// <summary>
        /// The ref string is both sent and returned; the two int table versions bound the range and
        /// go out only.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetListOfXMLRowUpdates", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetListOfXMLRowUpdatesResponse")]
        AutoloaderLib.AutoloaderReturnCode GetListOfXMLRowUpdates(ref string IncrementalUpdates, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, int StartingTableVersion, int EndingTableVersion);
        
        /// <summary>
        /// Identical parameters to GetListOfXMLRowUpdates; the action alone separates them.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetListOfXMLRowUpdates2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetListOfXMLRowUpdates2Response")]
        AutoloaderLib.AutoloaderReturnCode GetListOfXMLRowUpdates2(ref string IncrementalUpdates, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, int StartingTableVersion, int EndingTableVersion);
        
        /// <summary>
        /// Same inputs as the list calls, but the result is a ref List&lt;string&gt;, so the
        /// caller's list is serialized into the request as well.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetXMLRowUpdates", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetXMLRowUpdatesResponse")]
        AutoloaderLib.AutoloaderReturnCode GetXMLRowUpdates(ref System.Collections.Generic.List<string> XMLUpdates, string DatabaseName, string TableName, bool InternalUser, System.Guid FilterRecord, int StartingTableVersion, int EndingTableVersion);
        
        /// <summary>
        /// FileZipType is ref, so the caller's value goes out and the reply's value replaces it;
        /// Data is out and is filled only from the reply.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetFileChunkNCompress3", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetFileChunkNCompress3Response")]
        AutoloaderLib.AutoloaderReturnCode GetFileChunkNCompress3(string fileName, int index, ref int FileZipType, out byte[] Data);
        
        /// <summary>
        /// The split ReplyAction joins into one constant. Apart from its action, the signature
        /// matches GetFileChunkNCompress3.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/AutoloaderUpdaterGetFileChunkNCompress3", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/AutoloaderUpdaterGetFileChunkNCompress3Resp" +
            "onse")]
        AutoloaderLib.AutoloaderReturnCode AutoloaderUpdaterGetFileChunkNCompress3(string fileName, int index, ref int FileZipType, out byte[] Data);
        
        /// <summary>
        /// All four parameters are inputs and the only result is the return code.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/AddMachineInfo", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/AddMachineInfoResponse")]
        AutoloaderLib.AutoloaderReturnCode AddMachineInfo(System.Guid userID, System.Guid machineID, string machineName, string machineInfo);
        
        /// <summary>
        /// Adds internalIPAddress to AddMachineInfo's parameters under a separate action.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/AddMachineInfo2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/AddMachineInfo2Response")]
        AutoloaderLib.AutoloaderReturnCode AddMachineInfo2(System.Guid userID, System.Guid machineID, string machineName, string machineInfo, string internalIPAddress);
        
        /// <summary>
        /// Collapses the machine details into a single InputParams string, leaving their layout to
        /// caller and service.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/AddMachineInfoWithParams", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/AddMachineInfoWithParamsResponse")]
        AutoloaderLib.AutoloaderReturnCode AddMachineInfoWithParams(string InputParams);
        
        /// <summary>
        /// avgTransferRate is a float, which holds about seven significant digits; the remaining
        /// parameters are all inputs.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/AddDownloadInfo", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/AddDownloadInfoResponse")]
        AutoloaderLib.AutoloaderReturnCode AddDownloadInfo(System.Guid userID, System.Guid machineID, int autoloaderStatus, float avgTransferRate, string AutoloaderErrorDetail, int CacheRole, string UpgraderVersion);
        
        /// <summary>
        /// Declared void with four ref parameters and no status, so all four caller values are sent
        /// and then replaced from the reply.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderThrottleSettings", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderThrottleSettingsResponse")]
        void GetAutoloaderThrottleSettings(ref int iMaxSimultaneousConnections, ref string sEmail, ref string sProfile, ref bool bIsThrottled);
        
        /// <summary>
        /// Returns a plain string for a Guid user with no return code.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetClientsForUser", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetClientsForUserResponse")]
        string GetClientsForUser(System.Guid gUserID);
        
        /// <summary>
        /// userID is a string here, whereas GetClientsForUser takes a Guid.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetUserSettings", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetUserSettingsResponse")]
        string GetUserSettings(string userID);
        
        /// <summary>
        /// sClientIds is one string, so any list format is outside the contract; the split
        /// ReplyAction joins into a single constant.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderThrottleClientExceptions", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderThrottleClientExceptionsRespo" +
            "nse")]
        bool GetAutoloaderThrottleClientExceptions(string sClientIds);
        
        /// <summary>
        /// The ReplyAction ends with + "", which adds nothing to the constant. Being void does not
        /// make the call one-way; it still waits for the reply.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/InsertOrUpdateAutoloaderThrottleRecord", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/InsertOrUpdateAutoloaderThrottleRecordResponse" +
            "")]
        void InsertOrUpdateAutoloaderThrottleRecord(string sMacAddress, int iProgress);
        
        /// <summary>
        /// recordsXml is a plain string, so the XML inside is not validated by the contract.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/InsertAutoloaderServerSideRecords", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/InsertAutoloaderServerSideRecordsResponse")]
        void InsertAutoloaderServerSideRecords(string recordsXml);
        
        /// <summary>
        /// SessionID is a string rather than a Guid. It is the only parameter this call shares with
        /// UpdateAutoloaderSession.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/InsertAutoloaderSession", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/InsertAutoloaderSessionResponse")]
        void InsertAutoloaderSession(string SessionID, System.Guid UserID, System.Guid MachineID, System.DateTime StartTime);
        
        /// <summary>
        /// Sends Status and EndTime for the SessionID passed in; the call returns nothing and still
        /// waits for a reply.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/UpdateAutoloaderSession", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/UpdateAutoloaderSessionResponse")]
        void UpdateAutoloaderSession(string SessionID, int Status, System.DateTime EndTime);
        
        /// <summary>
        /// Takes no arguments and returns a bare int with no return code.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderThrottleRecordCount", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderThrottleRecordCountResponse")]
        int GetAutoloaderThrottleRecordCount();
        
        /// <summary>
        /// Adds a long version to GetTotalFileChunk's shape, so version values beyond the int range
        /// can be passed.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetTotalFileChunk2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetTotalFileChunk2Response")]
        AutoloaderLib.AutoloaderReturnCode GetTotalFileChunk2(ref int totalChunk, string filename, long version);
        
        /// <summary>
        /// data is a ref string[], so the caller's array is transmitted and then replaced from the
        /// reply.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetServerConfigurators", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetServerConfiguratorsResponse")]
        AutoloaderLib.AutoloaderReturnCode GetServerConfigurators(ref string[] data, System.Guid UserID);
        
        /// <summary>
        /// Same ref string[] output as GetServerConfigurators, but keyed by a configurator Guid
        /// instead of a user Guid.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetServerConfigurator", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetServerConfiguratorResponse")]
        AutoloaderLib.AutoloaderReturnCode GetServerConfigurator(ref string[] data, System.Guid configuratorID);
        
        /// <summary>
        /// ticket is ref, so the caller's current string goes out with the request as well.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetAuthenticationTicket", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetAuthenticationTicketResponse")]
        AutoloaderLib.AutoloaderReturnCode GetAuthenticationTicket(ref string ticket);
        
        /// <summary>
        /// Returns xmlApplications through ref for the given userID.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetServerManifestForUser", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetServerManifestForUserResponse")]
        AutoloaderLib.AutoloaderReturnCode GetServerManifestForUser(ref string xmlApplications, System.Guid userID);
        
        /// <summary>
        /// applicationName is ref and applicationID goes out only.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetApplicationName", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetApplicationNameResponse")]
        AutoloaderLib.AutoloaderReturnCode GetApplicationName(ref string applicationName, System.Guid applicationID);
        
        /// <summary>
        /// Takes no arguments. A false result and a thrown communication exception are separate
        /// outcomes for a caller to handle.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/IsAlive", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/IsAliveResponse")]
        bool IsAlive();
        
        /// <summary>
        /// Sends a string array and a flag and returns one bool for the whole set; the parameter
        /// name autoloderFiles is used as it stands.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/AreFilesExist", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/AreFilesExistResponse")]
        bool AreFilesExist(string[] arFiles, bool autoloderFiles);
        
        /// <summary>
        /// Single-file form of AreFilesExist with the same flag.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/IsFileExist", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/IsFileExistResponse")]
        bool IsFileExist(string file, bool autoloderFile);
        
        /// <summary>
        /// Returns an int count for the folder string with no return code.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/FilesCount", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/FilesCountResponse")]
        int FilesCount(string folder);
        
        /// <summary>
        /// Five ref values come back; fileSize is a long while totalChunks is an int, and version
        /// is a float.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetDotNetFrameworkVersion", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetDotNetFrameworkVersionResponse")]
        AutoloaderLib.AutoloaderReturnCode GetDotNetFrameworkVersion(ref float version, ref string basePath, ref string fileName, ref long fileSize, ref int totalChunks);
        
        /// <summary>
        /// UserBatchList is a single ref int rather than a list.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetUserPermissionList", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetUserPermissionListResponse")]
        AutoloaderLib.AutoloaderReturnCode GetUserPermissionList(string userID, int BatchType, ref int UserBatchList);
        
        /// <summary>
        /// ManifestXML goes out and ReturnXML is both sent and returned.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/CheckDatabaseUpdate", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/CheckDatabaseUpdateResponse")]
        AutoloaderLib.AutoloaderReturnCode CheckDatabaseUpdate(ref string ReturnXML, string ManifestXML);
        
        /// <summary>
        /// Same shape as CheckDatabaseUpdate under its own action.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/CheckBrandedDatabaseUpdate", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/CheckBrandedDatabaseUpdateResponse")]
        AutoloaderLib.AutoloaderReturnCode CheckBrandedDatabaseUpdate(ref string ReturnXML, string ManifestXML);
        
        /// <summary>
        /// Marked obsolete with no message, so calls produce a build-time warning but still
        /// compile, and the operation keeps its action in the contract.
        /// </summary>
        [System.ObsoleteAttribute()]
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/CheckSqlToAccessUpdate", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/CheckSqlToAccessUpdateResponse")]
        AutoloaderLib.AutoloaderReturnCode CheckSqlToAccessUpdate(ref string ReturnXML, string ManifestXML, bool IsInternalUser);
        
        /// <summary>
        /// The third parameter is IsCachePopulator, not IsInternalUser. Because both are bools in
        /// the same position, a call switched from the obsolete operation compiles without error
        /// while the flag's meaning changes.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/CheckSqlToAccessUpdate2", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/CheckSqlToAccessUpdate2Response")]
        AutoloaderLib.AutoloaderReturnCode CheckSqlToAccessUpdate2(ref string ReturnXML, string ManifestXML, bool IsCachePopulator);
        
        /// <summary>
        /// LastUpdate is a ref DateTime, so the caller's current value is sent before the reply
        /// replaces it.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetCustomDBLastUpdate", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetCustomDBLastUpdateResponse")]
        AutoloaderLib.AutoloaderReturnCode GetCustomDBLastUpdate(string UserID, ref System.DateTime LastUpdate);
        
        /// <summary>
        /// Same as GetCustomDBLastUpdate, but keyed by a MachineID string.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetCustomDBLastUpdateForMachine", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetCustomDBLastUpdateForMachineResponse")]
        AutoloaderLib.AutoloaderReturnCode GetCustomDBLastUpdateForMachine(string MachineID, ref System.DateTime LastUpdate);
        
        /// <summary>
        /// Setter counterpart of GetCustomDBLastUpdate; LastUpdate goes out by value and nothing
        /// comes back but the code.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/SetCustomDBLastUpdate", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/SetCustomDBLastUpdateResponse")]
        AutoloaderLib.AutoloaderReturnCode SetCustomDBLastUpdate(string UserID, System.DateTime LastUpdate);
        
        /// <summary>
        /// Machine-keyed counterpart of SetCustomDBLastUpdate.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/SetCustomDBLastUpdateForMachine", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/SetCustomDBLastUpdateForMachineResponse")]
        AutoloaderLib.AutoloaderReturnCode SetCustomDBLastUpdateForMachine(string MachineID, System.DateTime LastUpdate);
        
        /// <summary>
        /// UserID is a string and the answer returns through the ref bool beside the code.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/IsUserInternal", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/IsUserInternalResponse")]
        AutoloaderLib.AutoloaderReturnCode IsUserInternal(string UserID, ref bool InternalUser);
        
        /// <summary>
        /// MachineID is a Guid here, whereas the custom DB machine calls take a string.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/UpdateMachinesAutoloaderLastStarted", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/UpdateMachinesAutoloaderLastStartedResponse")]
        AutoloaderLib.AutoloaderReturnCode UpdateMachinesAutoloaderLastStarted(System.Guid MachineID);
        
        /// <summary>
        /// Declared void with only an out List&lt;int&gt;, so the request carries no arguments and
        /// no status comes back.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetListOfAllowablePK", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetListOfAllowablePKResponse")]
        void GetListOfAllowablePK(out System.Collections.Generic.List<int> lAllowable);
        
        /// <summary>
        /// RecordXml is sent as a plain string; the call returns nothing and still waits for a
        /// reply.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/SaveAutoloaderUpdateLogging", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/SaveAutoloaderUpdateLoggingResponse")]
        void SaveAutoloaderUpdateLogging(string RecordXml);
        
        /// <summary>
        /// Returns a bool for a version string with no return code.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/DoesDotNetVersionExist", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/DoesDotNetVersionExistResponse")]
        bool DoesDotNetVersionExist(string DotNetVersion);
        
        /// <summary>
        /// Same primaryKey-and-chunk shape as GetFileChunkForApplicationInstall, returning the
        /// chunk as a string.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetFileChunkForDotNetFrameWork", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetFileChunkForDotNetFrameWorkResponse")]
        string GetFileChunkForDotNetFrameWork(int primaryKey, int chunk);
        
        /// <summary>
        /// Returns the chunk total as the int result plus fileName and primaryKey by out;
        /// primaryKey has the same name and type as the first parameter of
        /// GetFileChunkForDotNetFrameWork.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetTotalFileChunksForDotNetFrameWork", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetTotalFileChunksForDotNetFrameWorkResponse")]
        int GetTotalFileChunksForDotNetFrameWork(string dotNetVersion, out string fileName, out int primaryKey);
        
        /// <summary>
        /// The ref string[] is sent and then replaced from the reply.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetListOfAutoloaderFiles", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetListOfAutoloaderFilesResponse")]
        AutoloaderLib.AutoloaderReturnCode GetListOfAutoloaderFiles(ref string[] autoloaderFiles);
        
        /// <summary>
        /// Returns two separate ref arrays. The contract does not tie their lengths, so pairing
        /// entries by index relies on the service filling both in step.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetListOfAutoloaderFilesWithVersions", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetListOfAutoloaderFilesWithVersionsResponse")]
        AutoloaderLib.AutoloaderReturnCode GetListOfAutoloaderFilesWithVersions(ref string[] AutoloaderFiles, ref string[] Versions);
        
        /// <summary>
        /// serializedInputs goes out; SerializedOutputs is out and comes only from the reply.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderFilesInfo", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderFilesInfoResponse")]
        AutoloaderLib.AutoloaderReturnCode GetAutoloaderFilesInfo(string serializedInputs, out string SerializedOutputs);
        
        /// <summary>
        /// size is an int, so sizes above 2,147,483,647 bytes cannot be reported.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderFileSize", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderFileSizeResponse")]
        AutoloaderLib.AutoloaderReturnCode GetAutoloaderFileSize(ref int size, string filename);
        
        /// <summary>
        /// Unlike GetFileChunk, data is ref byte[], so any bytes already in the caller's array are
        /// sent in the request as base64 before being replaced.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderFileChunkNZip", ReplyAction="http://FENMERO/IAutoloaderServicesWCF/GetAutoloaderFileChunkNZipResponse")]
        AutoloaderLib.AutoloaderReturnCode GetAutoloaderFileChunkNZip(string fileName, int offset, int length, ref byte[] data);
    }
}
