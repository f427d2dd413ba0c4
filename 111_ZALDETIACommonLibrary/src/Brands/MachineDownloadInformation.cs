/*
 * Holds per-machine autoloader download data and moves it through the binary serialization base
 * classes. Each class writes a version number first and reads its fields back in exactly the order
 * it wrote them. MachineDownloadInformation nests one AutoloaderDownloadInformationList per
 * integer key and serializes it inline through the same writer and reader. A stream written with a
 * different version number throws on load.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Brands
{
    /// <summary>
    /// This class keeps information to be used by AUTOLOADERS related to the version of the database they should be send to a consuming machine
    /// </summary>
    public class MachineDownloadInformation : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written before any field and compared on load; any other stored value throws.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public Guid MachineID { get; set; }
        public string MachineName { get; set; }
        public DateTime AutoloaderLastStarted { get; set; }
        public Dictionary<int, AutoloaderDownloadInformationList> BrandsToDownloads { get; set; }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            //first our primitive data
            writer.WriteOptimized(this.MachineID);
            writer.Write(this.MachineName);
            writer.WriteOptimized(this.AutoloaderLastStarted);

            // The dictionary is written as its count followed by key and list pairs, so
            // BrandsToDownloads must be non-null here. An empty dictionary writes only the count
            // 0.
            writer.WriteOptimized(this.BrandsToDownloads.Count);
            foreach (KeyValuePair<int, AutoloaderDownloadInformationList> kvp in this.BrandsToDownloads)
            {
                writer.WriteOptimized(kvp.Key);
                // The child list writes into the same writer, so its bytes sit between this key
                // and the next one.
                kvp.Value.GetBinarySerialization(writer);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);

        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iReadSerializeVersion = reader.ReadOptimizedInt16();
            if (iReadSerializeVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());


            this.MachineID = reader.ReadOptimizedGuid();
            this.MachineName = reader.ReadString();
            this.AutoloaderLastStarted = reader.ReadOptimizedDateTime();

            int iCount = reader.ReadOptimizedInt32();
            // Loading replaces any existing dictionary instead of merging into it.
            this.BrandsToDownloads = new Dictionary<int, AutoloaderDownloadInformationList>();
            int iKey;
            for (int i = 0; i < iCount; i++)
            {
                iKey = reader.ReadOptimizedInt32();
                AutoloaderDownloadInformationList lObject = new AutoloaderDownloadInformationList();
                lObject.LoadBinarySerialization(reader);
                this.BrandsToDownloads.Add(iKey, lObject);
            }

            // The reader is closed only for a top-level load; when a parent drives the load, it
            // still needs the shared reader for its following fields.
            if (!CalledFromParent)
                reader.Close();
        }
    }

    /// <summary>
    /// Class to hold information about a download related to a Database and a Machine, which can be instructed to 
    /// Download a database (Patch or Full DB)
    /// </summary>
    public class AutoloaderDownloadInformation : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public int BrandID { get; set; }
        public int PublishVersion { get; set; }
        public int BrandPKVersion { get; set; }
        public int CPFRVersion { get; set; }


        /// <summary>
        /// Writes the four integers in a fixed order, which LoadBinarySerialization must mirror
        /// exactly.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            //first our primitive data
            writer.WriteOptimized(this.BrandID);
            writer.WriteOptimized(this.PublishVersion);
            writer.WriteOptimized(this.BrandPKVersion);
            writer.WriteOptimized(this.CPFRVersion);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iReadSerializeVersion = reader.ReadOptimizedInt16();
            if (iReadSerializeVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            //first our primitive data
            this.BrandID = reader.ReadOptimizedInt32();
            this.PublishVersion = reader.ReadOptimizedInt32();
            this.BrandPKVersion = reader.ReadOptimizedInt32();
            this.CPFRVersion = reader.ReadOptimizedInt32();

            if (!CalledFromParent)
                reader.Close();
        }

    }

    /// <summary>
    /// The overrides give the list base its version number 1 and its element type.
    /// </summary>
    public class AutoloaderDownloadInformationList : WELLERIABinarySerializationList<AutoloaderDownloadInformation>
    {
        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(AutoloaderDownloadInformation); }
        }
    }
}
