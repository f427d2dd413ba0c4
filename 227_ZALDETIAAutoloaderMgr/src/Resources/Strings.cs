// Added: the message resources that PKDownloadResultHelper reads; the texts are in Strings.resx beside this file.
using System.Globalization;
using System.Resources;

namespace AutoloaderManagerResources
{
    /// <summary>
    /// Each property below fetches one text from the Strings resources through Get, so every read
    /// goes back to the ResourceManager.
    /// </summary>
    public static class Strings
    {
        /// <summary>
        /// The base name must equal the namespace and file name of the embedded Strings.resx; if
        /// they differ, every property throws MissingManifestResourceException.
        /// </summary>
        private static readonly ResourceManager m_oManager = new ResourceManager("AutoloaderManagerResources.Strings", typeof(Strings).Assembly);

        /// <summary>
        /// Left null, GetString uses the current UI culture.
        /// </summary>
        public static CultureInfo Culture { get; set; }

        /// <summary>
        /// Returns null when sName is not a key in the resources.
        /// </summary>
        private static string Get(string sName) { return m_oManager.GetString(sName, Culture); }

        /// <summary>
        /// Property names double as resource keys, so renaming one means renaming the matching resx
        /// entry.
        /// </summary>
        public static string PKDownloadResultErrorMessageErrorWhileUnzippingPK { get { return Get("PKDownloadResultErrorMessageErrorWhileUnzippingPK"); } }
        public static string PKDownloadResultErrorMessageFail { get { return Get("PKDownloadResultErrorMessageFail"); } }
        public static string PKDownloadResultErrorMessageCancel { get { return Get("PKDownloadResultErrorMessageCancel"); } }
        public static string PKDownloadResultErrorMessagePKNotSupported { get { return Get("PKDownloadResultErrorMessagePKNotSupported"); } }
        public static string PKDownloadResultErrorMessagePKAlreadyExist { get { return Get("PKDownloadResultErrorMessagePKAlreadyExist"); } }
        public static string PKDownloadResultErrorMessageNetworkFailure { get { return Get("PKDownloadResultErrorMessageNetworkFailure"); } }
    }
}
