/*
 * Defines two plain data holders: one pairs a source directory with a file name, and the other
 * carries a hash string and a chunk count that ZipFile keeps as its FileInfo.
 */
using System;

namespace ZALDETIA.FileCompressor
{
    public class ManifestOtherAppInfo
    {
        private string m_sSourceDir;
        private string m_sFile;

        public string SourceDirectory
        {
            set { m_sSourceDir = value; }
            get { return m_sSourceDir; }
        }

        public string FileName
        {
            set { m_sFile = value; }
            get { return m_sFile; }
        }

        /// <summary>
        /// Leaves both strings null until the properties are set.
        /// </summary>
        public ManifestOtherAppInfo() { }

        public ManifestOtherAppInfo(string Directory, string File)
        {
            this.m_sSourceDir = Directory;
            this.m_sFile = File;
        }

    }

    public class ManifestFileInfo
    {
        private string m_sHashCode;
        private int m_iChunkCount;


        public string HashCode
        {
            set { m_sHashCode = value; }
            get { return m_sHashCode; }
        }

        public int ChunkCount
        {
            set { m_iChunkCount = value; }
            get { return m_iChunkCount; }
        }

        /// <summary>
        /// HashCode starts null and ChunkCount starts at zero until they are assigned.
        /// </summary>
        public ManifestFileInfo() { }
    }

    
    
}          
