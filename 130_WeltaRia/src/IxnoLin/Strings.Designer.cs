namespace IxnoLin {
    using System;
    
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Strings {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Strings() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("WeltaRia.DaltaRix.resources.Strings", typeof(Strings).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to CLOSE THIS QUOTE.
        /// </summary>
        internal static string CloseThisQuote {
            get {
                return ResourceManager.GetString("CloseThisQuote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to General network error: please ensure your network is operating properly..
        /// </summary>
        internal static string GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly {
            get {
                return ResourceManager.GetString("GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to If you do need to keep your local changes for reference.
        /// </summary>
        internal static string IfYouDoNeedToKeepYourLocalChangesForReference {
            get {
                return ResourceManager.GetString("IfYouDoNeedToKeepYourLocalChangesForReference", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to If you do not need to keep your local changes.
        /// </summary>
        internal static string IfYouDoNotNeedToKeepYourLocalChanges {
            get {
                return ResourceManager.GetString("IfYouDoNotNeedToKeepYourLocalChanges", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Import latest copy of this quote from the server.
        /// </summary>
        internal static string ImportLatestCopyOfThisQuoteFromTheServer {
            get {
                return ResourceManager.GetString("ImportLatestCopyOfThisQuoteFromTheServer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Make a copy of this quote.
        /// </summary>
        internal static string MakeACopyOfThisQuote {
            get {
                return ResourceManager.GetString("MakeACopyOfThisQuote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Manually import this quote from the server and choose &apos;Download from Server&apos;..
        /// </summary>
        internal static string ManuallyImportThisQuoteFromTheServerAndChooseDownloadFromServer {
            get {
                return ResourceManager.GetString("ManuallyImportThisQuoteFromTheServerAndChooseDownloadFromServer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Manually import this quote from the server and choose &apos;Download from Server&apos; AND &apos;Force Download of all lines&apos;..
        /// </summary>
        internal static string ManuallyImportThisQuoteFromTheServerAndChooseDownloadFromServerForceDownload {
            get {
                return ResourceManager.GetString("ManuallyImportThisQuoteFromTheServerAndChooseDownloadFromServerForceDownload", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to -Manually merge your changes from the copied quote into this quote..
        /// </summary>
        internal static string ManuallyMergeYourChangesFromTheCopiedQuoteIntoThisQuote {
            get {
                return ResourceManager.GetString("ManuallyMergeYourChangesFromTheCopiedQuoteIntoThisQuote", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Order Quote in Background: Quote number {0} failed. No message received for order. {1}.
        /// </summary>
        internal static string OrderQuoteInBackgroundQuoteNumberFailedNoMessageReceivedForOrderGeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly {
            get {
                return ResourceManager.GetString("OrderQuoteInBackgroundQuoteNumberFailedNoMessageReceivedForOrderGeneralNetworkErrorP" +
                        "leaseEnsureYourNetworkIsOperatingProperly", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Order Quote in Background: Quote number {0} failed with status of {1}.
        /// </summary>
        internal static string OrderQuoteInBackgroundQuoteNumberFailedWithStatusOfStatusMsg {
            get {
                return ResourceManager.GetString("OrderQuoteInBackgroundQuoteNumberFailedWithStatusOfStatusMsg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Order Quote in Background: Quote number {0} Successful.
        /// </summary>
        internal static string OrderQuoteInBackgroundSuccessfulQuoteNumber {
            get {
                return ResourceManager.GetString("OrderQuoteInBackgroundSuccessfulQuoteNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Order Quote: Quote number {0} failed..
        /// </summary>
        internal static string OrderQuoteQuoteNumberFailed {
            get {
                return ResourceManager.GetString("OrderQuoteQuoteNumberFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please clear this error message and try to upload the quote manually..
        /// </summary>
        internal static string PleaseClearThisErrorMessageAndTryToUploadTheQuoteManually {
            get {
                return ResourceManager.GetString("PleaseClearThisErrorMessageAndTryToUploadTheQuoteManually", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Please do one of the following to resolve this issue..
        /// </summary>
        internal static string PleaseDoOneOfTheFollowing {
            get {
                return ResourceManager.GetString("PleaseDoOneOfTheFollowing", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Download of quote failed: &lt;RETURN CODE={0}&gt;..
        /// </summary>
        internal static string QuoteDownloadErrorMessage {
            get {
                return ResourceManager.GetString("QuoteDownloadErrorMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to 
        ///QuoteNumber = &lt;{0}&gt;
        ///QuoteID = &lt;{1}&gt;
        ///
        ///.
        /// </summary>
        internal static string QuoteErrorInfo {
            get {
                return ResourceManager.GetString("QuoteErrorInfo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Exception importing quote:.
        /// </summary>
        internal static string QuoteImportExceptionMessage {
            get {
                return ResourceManager.GetString("QuoteImportExceptionMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The quote ID &quot;{0}&quot; is not associated with a local quote marked as Dirty or queued for a background process..
        /// </summary>
        internal static string QuoteQuoteIdIsNoLongerDirtyOrQueuedForBackgroundProcess {
            get {
                return ResourceManager.GetString("QuoteQuoteIdIsNoLongerDirtyOrQueuedForBackgroundProcess", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Save of quote failed:.
        /// </summary>
        internal static string QuoteSaveErrorMessage {
            get {
                return ResourceManager.GetString("QuoteSaveErrorMessage", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to  The server copy was last modified at {0:d, t}..
        /// </summary>
        internal static string TheServerCopyWasLastModifiedAtDate1 {
            get {
                return ResourceManager.GetString("TheServerCopyWasLastModifiedAtDate1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to This quote has exceeded the maximum number of upload attempts..
        /// </summary>
        internal static string ThisQuoteHasExceededTheMaximumNumberOfUploadAttempts {
            get {
                return ResourceManager.GetString("ThisQuoteHasExceededTheMaximumNumberOfUploadAttempts", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Uploaded quote with number: {0}.
        /// </summary>
        internal static string UploadedQuoteQuoteNumber {
            get {
                return ResourceManager.GetString("UploadedQuoteQuoteNumber", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Upload quote failed: &lt;QUOTE NUMBER={0}, QUOTE ID={1}, Error: &lt;{2}).
        /// </summary>
        internal static string UploadQuoteFailed {
            get {
                return ResourceManager.GetString("UploadQuoteFailed", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Upload quote failed because the quote could not be loaded..
        /// </summary>
        internal static string UploadQuoteFailedBecauseTheQuoteCannotBeLoaded {
            get {
                return ResourceManager.GetString("UploadQuoteFailedBecauseTheQuoteCannotBeLoaded", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Upload quote failed because the quote file was not found.  Please make sure that the quote file &apos;{0}&apos; is saved locally..
        /// </summary>
        internal static string UploadQuoteFailedBecauseTheQuoteFileWasNotFound {
            get {
                return ResourceManager.GetString("UploadQuoteFailedBecauseTheQuoteFileWasNotFound", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Upload quote failed because the server and client have different line item masters:.
        /// </summary>
        internal static string UploadQuoteFailedTheServerAndClientHaveDifferentLineItemMasters {
            get {
                return ResourceManager.GetString("UploadQuoteFailedTheServerAndClientHaveDifferentLineItemMasters", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Upload quote failed- The server has a last modified date of {0:d, t} the local quote has a last modified date of {1:d, t}.
        /// </summary>
        internal static string UploadQuoteFailedTheServerHasALastModifiedDateOfDate1TheLocalQuoteHasALastModifiedDateOfDate2 {
            get {
                return ResourceManager.GetString("UploadQuoteFailedTheServerHasALastModifiedDateOfDate1TheLocalQuoteHasALastModifiedDateOfDate2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Upload quote failed because the server could not provide a last modified timestamp for the quote on the server..
        /// </summary>
        internal static string UploadQuoteFailedUnableToGetTheQuotesLastModifiedTimestampFromTheServer {
            get {
                return ResourceManager.GetString("UploadQuoteFailedUnableToGetTheQuotesLastModifiedTimestampFromTheServer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Upload quote failed because the server could not validate the line item master IDs for your quote.
        /// </summary>
        internal static string UploadQuoteFailedUnableToValidateLineItemMasterIDs {
            get {
                return ResourceManager.GetString("UploadQuoteFailedUnableToValidateLineItemMasterIDs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to We have tried to upload this quote {0} times without success. It will not be uploaded automatically again..
        /// </summary>
        internal static string WeHaveTriedToUploadThisQuoteNTimes {
            get {
                return ResourceManager.GetString("WeHaveTriedToUploadThisQuoteNTimes", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Your copy of this quote is missing line item masters that are present on the server:.
        /// </summary>
        internal static string YourCopyOfThisQuoteIsMissingLineItemMastersThatArePresentOnTheServer {
            get {
                return ResourceManager.GetString("YourCopyOfThisQuoteIsMissingLineItemMastersThatArePresentOnTheServer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Your copy of this quote is out of date..
        /// </summary>
        internal static string YourCopyOfThisQuoteIsOutOfDate {
            get {
                return ResourceManager.GetString("YourCopyOfThisQuoteIsOutOfDate", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to  You copy of the quote was last modified at {0:d, t}..
        /// </summary>
        internal static string YourQuoteWasLastModifiedAtDate1 {
            get {
                return ResourceManager.GetString("YourQuoteWasLastModifiedAtDate1", resourceCulture);
            }
        }
    }
}
