/*
 * Stores and reads history data as blobs in one Azure Blob Storage container, under a folder path
 * taken from the configured location. SetupContainers runs lazily at the start of every public
 * method other than the constructor. It splits the location into a container address and a
 * sub-folder, then fixes _container and _folderConfig for the life of the instance. Each blob name
 * is that sub-folder plus "history/", a kind folder (quote, lineitemmaster or lineitem), a content
 * folder (xmlcomp or detail) and a Guid. Byte arrays passed in are uploaded as they are. XML
 * strings and detail header lists are zipped before upload, and detail blobs read back as text are
 * unzipped.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using Azure.Storage;
using Azure.Storage.Blobs;
using Azure.Storage.Blobs.Specialized;
using System;
using System.IO;
using System.Text;
using System.Threading.Tasks;

namespace ZALDETIA.History
{
    /// <summary>
    /// Configuration is read only once, at first use, so later changes to Location or Token on the
    /// shared HistoryServiceConfiguration object do not reach an instance that has already finished
    /// setup.
    /// </summary>
    internal class HistoryDataAccessAzureBlob
    {
        private HistoryServiceConfiguration _config;
        /// <summary>
        /// Client for the container named by the first path segment of Location; null until
        /// SetupContainers succeeds.
        /// </summary>
        private BlobContainerClient _container;
        /// <summary>
        /// Sub-folder prefix put before every blob name, e.g. "a/b/history/" for a location whose
        /// path is /c/a/b/.
        /// </summary>
        private string _folderConfig;
        /// <summary>
        /// Set last in SetupContainers; _setup is the lock that stops two threads from running
        /// setup at the same time.
        /// </summary>
        private bool _setupComplete = false;
        private readonly object _setup = new object();
        // location of history
        private const string LastSave = "lastsave";
        /// <summary>
        /// The leading slash joins this to the sub-folder, whose own trailing slash is removed in
        /// SetupContainers.
        /// </summary>
        private const string HISTORY_STORAGE = "/history/";
        // locations within the /history/ folder
        private const string QUOTE_FOLDER = "quote/";
        private const string LIM_FOLDER = "lineitemmaster/";
        private const string LI_FOLDER = "lineitem/";
        private const string XMLCOMP_FOLDER = "xmlcomp/";
        private const string DETAIL_FOLDER = "detail/";

        public HistoryDataAccessAzureBlob(HistoryServiceConfiguration configuration)
        {
            this._config = configuration;
        }

        /// <summary>
        /// Parses Location through Uri.Segments; a path /c/a/b/ gives "/", "c/", "a/", "b/". The
        /// second segment names the container, and every later segment forms the sub-folder, here
        /// "a/b", so _folderConfig becomes "a/b/history/". Throws when there is no third segment,
        /// when any of the first three is blank, or when the third is a bare "/" (as from an empty
        /// folder name in "//"). A throw leaves _setupComplete false, so the next call parses again
        /// and throws again.
        /// </summary>
        private void SetupContainers()
        {
            // Fast path once setup has finished, so the lock is not taken on every call.
            if (_setupComplete)
            {
                return;
            }
            lock (_setup)
            {

                // Checked again under the lock: a thread that waited while another finished setup
                // returns here instead of building the client a second time.
                if (_setupComplete)
                {
                    return;
                }
                var tempToken = _config.Token;
                // The leading "?" is dropped because one is added when the container address is
                // built below.
                if (tempToken.StartsWith("?"))
                {
                    tempToken = tempToken.Substring(1);
                }
                var uri = new Uri(_config.Location);
                var throwUri = false;
                // Fewer than three segments means the path names only a container, with no
                // sub-folder.
                if (uri.Segments.Length < 3)
                {
                    throwUri = true;
                }
                else
                {
                    if (uri.Segments[0].Trim().Length == 0 || uri.Segments[1].Trim().Length == 0 || uri.Segments[2].Trim().Length == 0)
                    {
                        throwUri = true;
                    }
                    else
                    {
                        if (uri.Segments[2].Trim() == "/")
                        {
                            throwUri = true;
                        }
                    }
                }
                if (throwUri)
                {
                    throw new Exception(String.Format("{0} does not appear to contain a sub-folder to store history. A container and a sub folder are required.", uri) + Environment.NewLine + "i.e." + Environment.NewLine + "https://azure/customer/cusomter-dev/");
                }
                // Container address: scheme, host, the root and container segments, then the token
                // as the query string.
                var containerUri = new Uri(uri.Scheme + ":\\\\" + uri.Host + uri.Segments[0] + uri.Segments[1] + "?" + tempToken);
                _container = new BlobContainerClient(containerUri);
                var sbFolder = new System.Text.StringBuilder();
                // Joins every segment after the container, keeping their slashes, so "a/" and "b/"
                // become "a/b/".
                for(int i = 2; i < uri.Segments.Length; i++)
                {
                    sbFolder.Append(uri.Segments[i]);
                }
                string subFolder = sbFolder.ToString();
                // Trimmed so that "a/b" plus "/history/" gives a single separator.
                if (subFolder.EndsWith("/"))
                {
                    subFolder = subFolder.Substring(0, subFolder.Length - 1);
                }
                _folderConfig = subFolder + HISTORY_STORAGE;
                // Set only after both fields are assigned, so a failed parse above leaves setup to
                // be retried.
                _setupComplete = true;
            }
        }

        /// <summary>
        /// Returns the stored compressed bytes unchanged, or null when the blob is missing or
        /// empty; HistoryService takes null as the cue to read SQL instead.
        /// </summary>
        public byte[]  GetQuoteHistoryXMLComp(Guid quoteId)
        {
            SetupContainers();
            var folder = String.Format("{0}{1}{2}{3}", _folderConfig, QUOTE_FOLDER, XMLCOMP_FOLDER, quoteId);
            return GetHistoryData(folder);
        }

        /// <summary>
        /// Zips the XML and writes it under the same name that GetQuoteHistoryXMLComp reads,
        /// replacing any earlier copy.
        /// </summary>
        public void SaveQuoteHistoryXML(Guid quoteId, string historyXML)
        {
            SetupContainers();
            var folder = String.Format("{0}{1}{2}{3}", _folderConfig, QUOTE_FOLDER, XMLCOMP_FOLDER, quoteId);
            var compressedData = ZALDETIA.CommonLibrary.Zip.ZipData(historyXML);
            SaveHistoryData(folder, compressedData);
        }

        /// <summary>
        /// Stores already-compressed bytes unchanged; SaveHistoryItemToCloud uses it and then reads
        /// the blob back.
        /// </summary>
        public void SaveQuoteHistoryXMLComp(Guid quoteId, byte[] historyXMLComp)
        {
            SetupContainers();
            var folder = String.Format("{0}{1}{2}{3}", _folderConfig, QUOTE_FOLDER, XMLCOMP_FOLDER, quoteId);
            SaveHistoryData(folder, historyXMLComp);
        }

        /// <summary>
        /// Same pattern as the quote methods, under lineitemmaster/xmlcomp/.
        /// </summary>
        public byte[] GetLineItemMasterHistoryXMLComp(Guid lineItemMasterId) 
        {
            SetupContainers();
            var folder = String.Format("{0}{1}{2}{3}", _folderConfig, LIM_FOLDER, XMLCOMP_FOLDER, lineItemMasterId);
            return GetHistoryData(folder);
        }

        public void SaveLineItemMasterHistoryXML(Guid lineItemMasterId, string historyXML)
        {
            SetupContainers();
            var folder = String.Format("{0}{1}{2}{3}", _folderConfig, LIM_FOLDER, XMLCOMP_FOLDER, lineItemMasterId);
            var compressedData = ZALDETIA.CommonLibrary.Zip.ZipData(historyXML);
            SaveHistoryData(folder, compressedData);
        }

        public void SaveLineItemMasterHistoryXMLComp(Guid lineItemMasterId, byte[] historyXMLComp)
        {
            SetupContainers();
            var folder = String.Format("{0}{1}{2}{3}", _folderConfig, LIM_FOLDER, XMLCOMP_FOLDER, lineItemMasterId);
            SaveHistoryData(folder, historyXMLComp);
        }

        /// <summary>
        /// Returns the detail bytes still zipped, or null for a non-detail type or a missing or
        /// empty blob; SaveHistoryItemToCloud uses it to read back a write.
        /// </summary>
        private byte[] GetHistoryDetailCompressed(Guid historyDetailId, HistoryDataType detailType)
        {
            SetupContainers();
            string quoteFolder;
            if (GetHistoryDetailFolderName(detailType, out quoteFolder))
            {
                var folder = String.Format("{0}{1}{2}{3}", _folderConfig, quoteFolder, DETAIL_FOLDER, historyDetailId);
                return GetHistoryData(folder);                
            }
            return null;
        }
        /// <summary>
        /// Returns the unzipped detail text, or an empty string when the type has no detail folder
        /// or the blob is missing or empty; callers treat empty as not found.
        /// </summary>
        public async Task<string> GetHistoryDetailAsync(Guid historyDetailId, HistoryDataType detailType)
        {
            SetupContainers();
            var result = string.Empty;
            string quoteFolder;
            if (GetHistoryDetailFolderName(detailType, out quoteFolder))
            {
                var folder = String.Format("{0}{1}{2}{3}", _folderConfig, quoteFolder, DETAIL_FOLDER, historyDetailId);
                var data = await GetHistoryDataAsync(folder);
                if (data != null)
                {
                    result = ZALDETIA.CommonLibrary.Zip.UnZipData(data);
                }
            }
            return result;
        }


        /// <summary>
        /// Fills each entry's HistoryEntryDetailHeaderList in place from its detail blob, one
        /// existence check and one download per entry. An entry is left unchanged when its DetailFK
        /// is empty or its blob is missing or empty. Every entry is left unchanged when the type is
        /// not a detail type.
        /// </summary>
        public void LoadHistoryDetailData(HistoryEntryList historyEntries, HistoryDataType detailType)
        {
            SetupContainers();
            string detailFolder;
            foreach (HistoryEntry entry in historyEntries)
            {
                if (entry.DetailFK != Guid.Empty && GetHistoryDetailFolderName(detailType, out detailFolder))
                {
                    var detailLocation = String.Format("{0}{1}{2}{3}", _folderConfig, detailFolder, DETAIL_FOLDER, entry.DetailFK);
                    BlobClient blob = _container.GetBlobClient(detailLocation);
                    if (blob.Exists())
                    {
                        using (var stream = new MemoryStream())
                        {
                            blob.DownloadTo(stream);
                            if (stream.CanRead && stream.Length > 0)
                            {
                                entry.HistoryEntryDetailHeaderList.LoadSerialization(ZALDETIA.CommonLibrary.Zip.UnZipData(stream.ToArray()));
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Always creates a new Guid, so each save writes a new blob rather than replacing the
        /// entry's earlier detail. The Guid is returned even when the type has no detail folder and
        /// nothing was written; HistoryService stores it in DetailFK.
        /// </summary>
        public Guid SaveHistoryDetailData(HistoryEntry he, HistoryDataType detailType)
        {
            SetupContainers();
            var detailID = Guid.NewGuid();
            string detailFolder;
            if (GetHistoryDetailFolderName(detailType, out detailFolder))
            {
                var detailLocation = String.Format("{0}{1}{2}{3}", _folderConfig, detailFolder, DETAIL_FOLDER, detailID);
                BlobClient blob = _container.GetBlobClient(detailLocation);
                if (blob != null)
                {
                    using (var stream = new MemoryStream(ZALDETIA.CommonLibrary.Zip.ZipData(he.HistoryEntryDetailHeaderList.GetSerialization())))
                    {
                        blob.Upload(stream, overwrite: true);
                    }
                }
            }
            return detailID;
        }

        /// <summary>
        /// Writes caller-supplied bytes unchanged under the given id, replacing any blob already
        /// there; nothing is written for a non-detail type.
        /// </summary>
        public void SaveHistoryDetailData(Guid detailId, byte[] detailData, HistoryDataType detailType)
        {
            SetupContainers();
            string detailFolder;
            if (GetHistoryDetailFolderName(detailType, out detailFolder))
            {
                var detailLocation = String.Format("{0}{1}{2}{3}", _folderConfig, detailFolder, DETAIL_FOLDER, detailId);
                BlobClient blob = _container.GetBlobClient(detailLocation);
                if (blob != null)
                {
                    using (var stream = new MemoryStream(detailData))
                    {
                        blob.Upload(stream, overwrite: true);
                    }
                }
            }
        }

        /// <summary>
        /// Shared synchronous read: null when the blob does not exist or has zero length, otherwise
        /// its full content.
        /// </summary>
        private byte[] GetHistoryData(string folder)
        {
            byte[] result = null;
            SetupContainers();
            BlobClient blob = _container.GetBlobClient(folder);
            if (blob.Exists())
            {
                using (var stream = new MemoryStream())
                {
                    blob.DownloadTo(stream);
                    if (stream.CanRead && stream.Length > 0)
                    {
                        result = stream.ToArray();
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// Async form of GetHistoryData; ConfigureAwait(false) lets each continuation run without
        /// the caller's context.
        /// </summary>
        private async Task<byte[]> GetHistoryDataAsync(string folder)
        {
            byte[] data = null;
            SetupContainers();
            BlobClient blob = _container.GetBlobClient(folder);
            if (await blob.ExistsAsync().ConfigureAwait(false))
            {
                using (var stream = new MemoryStream())
                {
                    await blob.DownloadToAsync(stream).ConfigureAwait(false);
                    if (stream.CanRead && stream.Length > 0)
                    {
                        data = stream.ToArray();
                    }
                }
            }
            return data;
        }
        /// <summary>
        /// Uploads with overwrite, so saving to an existing name replaces its content.
        /// </summary>
        private void SaveHistoryData(string folder, byte[] historyData)
        {
            SetupContainers();
            BlobClient blob = _container.GetBlobClient(folder);
            if (blob != null)
            {
                using (var stream = new MemoryStream(historyData))
                {
                    blob.Upload(stream, overwrite: true);
                }
            }
        }
        /// <summary>
        /// Writes one item to blob storage, reads it back and returns whether the stored bytes
        /// equal CompressedData. Both steps run whatever StorageType is set, so Location must still
        /// parse. For a type outside the five listed cases, nothing is written and historyBytes
        /// stays null, which compares as an empty span. The result is then true only if
        /// CompressedData is null or empty.
        /// </summary>
        public bool SaveHistoryItemToCloud(HistoryDataItem historyData)
        {
            byte[] historyBytes = null;
            SetupContainers();
            switch (historyData.DataType)
            {
                case HistoryDataType.QuoteHistoryXMLComp:
                    SaveQuoteHistoryXMLComp(historyData.Id, historyData.CompressedData);
                    historyBytes = GetQuoteHistoryXMLComp(historyData.Id);
                    break;
                case HistoryDataType.LineItemMasterHistoryXMLComp:
                    SaveLineItemMasterHistoryXMLComp(historyData.Id, historyData.CompressedData);
                    historyBytes = GetLineItemMasterHistoryXMLComp(historyData.Id);
                    break;
                case HistoryDataType.QuoteDetail:
                case HistoryDataType.LineItemMasterDetail:
                case HistoryDataType.LineItemDetail:
                    SaveHistoryDetailData(historyData.Id, historyData.CompressedData, historyData.DataType);
                    historyBytes = GetHistoryDetailCompressed(historyData.Id, historyData.DataType);
                    break;
                default:
                    break;
            }
            return ByteArrayCompare(historyData.CompressedData, historyBytes);
        }

        /// <summary>
        /// Byte arrays convert to spans implicitly, with null becoming an empty span; SequenceEqual
        /// compares lengths first, then each byte.
        /// </summary>
        private bool ByteArrayCompare(ReadOnlySpan<byte> a1, ReadOnlySpan<byte> a2)
        {
            return a1.SequenceEqual(a2);
        }

        /// <summary>
        /// Maps the three detail types to their kind folder. Any other type yields false and an
        /// empty name, and callers then skip the blob.
        /// </summary>
        private bool GetHistoryDetailFolderName(HistoryDataType historyType, out string folderName)
        {
            folderName = string.Empty;
            var result = true;
            switch (historyType)
            {
                case HistoryDataType.QuoteDetail:
                    folderName = QUOTE_FOLDER;
                    break;
                case HistoryDataType.LineItemMasterDetail:
                    folderName = LIM_FOLDER;
                    break;
                case HistoryDataType.LineItemDetail:
                    folderName = LI_FOLDER;
                    break;
                default:
                    result = false;
                    break;
            }
            return result;
        }

    }
}
