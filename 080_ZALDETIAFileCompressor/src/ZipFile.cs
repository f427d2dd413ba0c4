/*
 * Pairs each source file with the archive it will become: ZipFile derives an output name and a
 * destination path from the source's file name, the destination folder and the ZipTypes format.
 * ZipFileList gives one destination folder to every entry it creates, and it can return their
 * source paths in insertion order. Zip and Compression both map to .zip, and only GZip maps to
 * .gz.
 */
using System.Collections.Generic;

namespace ZALDETIA.FileCompressor
{
    /// <summary>
    /// Every ZipFile created through AddZipFile gets the folder passed to this constructor; items
    /// added directly through List.Add keep whatever folder they were built with.
    /// </summary>
    public class ZipFileList : List<ZALDETIA.FileCompressor.ZipFile>
    {
        private string m_sDestPath;

        public ZipFileList(string DestPath)
        {
            m_sDestPath = DestPath;
        }

        /// <summary>
        /// Builds the entry with the shared destination folder, appends it to the list and returns
        /// that same instance.
        /// </summary>
        public ZALDETIA.FileCompressor.ZipFile AddZipFile(string source, ManifestFileInfo mfi, ZipTypes ZipType)
        {
            ZALDETIA.FileCompressor.ZipFile zf = new ZALDETIA.FileCompressor.ZipFile(source, m_sDestPath, mfi, ZipType);
            this.Add(zf);

            return zf;
        }

        /// <summary>
        /// Copies each entry's SourceFile in list order; an empty list gives an empty array.
        /// </summary>
        public string[] GetSourceFileArray()
        {
            string[] sourcefilelist = new string[this.Count];

            int i = 0;
            foreach (ZipFile zf in this)
            {
                sourcefilelist[i] = zf.SourceFile;
                i++;
            }

            return sourcefilelist;
        }
    }

    public enum ZipTypes
    {
        Zip,
        Compression,
        GZip
    };

    /// <summary>
    /// Just a handy object to keep our zipfile stuff together
    /// </summary>
    public class ZipFile
    {
        private const string ZIP_EXT  = ".zip";
        private const string GZIP_EXT = ".gz";

        private string m_sSourceFile;
        private string m_sDestFile;
        private string m_sFileName;
        private string m_sDestPath;
        private ManifestFileInfo m_oManifestFileInfo;
        private ZipTypes m_oZipType;

        /// <summary>
        /// ZipType and the destination folder are stored before SourceFile because its setter reads
        /// both to build DestFile; assigning SourceFile first would build the path from the default
        /// Zip type and a null folder.
        /// </summary>
        public ZipFile(string source, string DestPath, ManifestFileInfo mfi, ZipTypes ZipType)
        {
            this.m_oZipType = ZipType;
            this.m_sDestPath = DestPath;
            this.SourceFile = source;
            this.m_oManifestFileInfo = mfi;
           
        }

        public string SourceFile
        {
            // Also derives FileName and DestFile: for example, source C:\data\report.txt with
            // folder D:\out gives report.txt and D:\out\report.txt.zip for Zip or Compression, or
            // D:\out\report.txt.gz for GZip. DestFile is recomputed only here, so later ZipType
            // changes do not reach it.
            set { this.m_sSourceFile = value; this.m_sFileName = System.IO.Path.GetFileName(this.m_sSourceFile); 
                    
                    if(this.ZipType == ZipTypes.Zip || this.ZipType == ZipTypes.Compression)
                        this.m_sDestFile = this.m_sDestPath + "\\" + this.m_sFileName + ZIP_EXT;
                    else
                        this.m_sDestFile = this.m_sDestPath + "\\" + this.m_sFileName + GZIP_EXT;
                }
            get { return this.m_sSourceFile; }
        }

        public string FileName { get { return m_sFileName; } }
        /// <summary>
        /// Computed from the current ZipType on each read, unlike DestFile.
        /// </summary>
        public string ZipFileName
        {
            get
            {
                if (this.ZipType == ZipTypes.Zip || this.ZipType == ZipTypes.Compression)
                    return this.m_sFileName + ZIP_EXT;
                else
                    return this.m_sFileName + GZIP_EXT; 
            }
        }
        public string DestFile { get { return m_sDestFile; } }
        public ManifestFileInfo FileInfo { get { return m_oManifestFileInfo; } }
        /// <summary>
        /// The constructor does not set these two, so they stay zero until they are assigned.
        /// </summary>
        public int TotalChunks { set; get; }
        public long FileChunkSize { set; get; }
        public ZipTypes ZipType { set { this.m_oZipType = value; } get { return this.m_oZipType; } }


        public override string ToString()
        {
            return this.SourceFile;
        }
    }
}
