/*
 * Holds one manifest entry: a file name, its chunk count, its chunk size and the ZipTypes format
 * that applies, all freely settable through properties with no validation.
 */
namespace ZALDETIA.FileCompressor
{
    public class ManifestFileEntry
    {
        private string m_sFileName;
        private int m_iTotalChunks;
        private ZipTypes m_oZipType;
        private long m_lFileChunkSize;

        /// <summary>
        /// Defaults to an empty name, zero chunks, zero chunk size and the Zip format, so a bare
        /// entry never has a null name.
        /// </summary>
        public ManifestFileEntry()
        {
            m_sFileName = string.Empty;
            m_iTotalChunks = 0;
            m_oZipType = ZipTypes.Zip;
            m_lFileChunkSize = 0;
        }

        /// <summary>
        /// Stores the arguments as given; nothing checks that TotalChunks or FileChunkSize are
        /// positive or that FileName is non-null.
        /// </summary>
        public ManifestFileEntry(string FileName, int TotalChunks, ZipTypes ZipType, long FileChunkSize)
        {
            this.m_sFileName = FileName;
            this.m_iTotalChunks = TotalChunks;
            this.m_oZipType = ZipType;
            this.m_lFileChunkSize = FileChunkSize;
        }

        public string FileName
        {
            set { this.m_sFileName = value; }
            get { return this.m_sFileName; }
        }

        public int TotalChunks
        {
            set { this.m_iTotalChunks = value; }
            get { return this.m_iTotalChunks; }
        }

        public long FileChunkSize
        {
            set { this.m_lFileChunkSize = value; }
            get { return this.m_lFileChunkSize; }
        }

        public ZipTypes ZipType
        {
            set { this.m_oZipType = value; }
            get { return this.m_oZipType; }
        }
    }
}
