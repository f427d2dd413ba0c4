using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.IO;
using System.Globalization;
using ZALDETIA.AutoloaderLib;

namespace ZALDETIA.Autoloader
{
    /// <summary>
    /// Container class for a list of objects to purge (files and/or folders).
    /// </summary>
    public class PurgeItems
    {
        /// <summary>
        /// List of files to be purged.
        /// </summary>
        public PurgeFileList PurgeFiles { get; set; }

        /// <summary>
        /// List of folders to be purged.
        /// </summary>
        public PurgeFolderList PurgeFolders { get; set; }

        /// <summary>
        /// Instantiate list of objects with no items to purge.
        /// </summary>
        public PurgeItems()
            : this(new PurgeFileList(), new PurgeFolderList())
        {
            //No-Op
        }

        /// <summary>
        /// Instantiate list of objects with a list of files and/or folders to purge.
        /// </summary>
        /// <param name="purgeFiles"></param>
        /// <param name="purgeFolders"></param>
        public PurgeItems(PurgeFileList purgeFiles, PurgeFolderList purgeFolders)
        {
            this.PurgeFiles = purgeFiles;
            this.PurgeFolders = purgeFolders;
        }

        #region Load from file and Serialization

        /// <summary>
        /// Loads a list of folders and/or files purge from the xml document.
        /// </summary>
        /// <param name="filePath">
        /// Path to the encrypted xml file containing the purge list.
        /// </param>
        public void Load(string filePath)
        {
            // The whole file is read in one go, so its length must fit in an int.
            var fs = File.Open(filePath, FileMode.Open);
            var rdr = new BinaryReader(fs);
            byte[] buffer = rdr.ReadBytes((int)rdr.BaseStream.Length);
            // Closing the reader also closes the underlying file stream.
            rdr.Close();

            var encryiptor = new BaseCampEncryption();
            byte[] decrypted = encryiptor.Decrypt(buffer);
            // The decrypted bytes must be UTF-8 XML whose root is the PurgeItems element.
            this.LoadSerialization(UTF8Encoding.UTF8.GetString(decrypted));
        }

        /// <summary>
        /// Get a xml document containing the list of files and folders to be purged.
        /// </summary>
        /// <returns></returns>
        protected string GetSerialization()
        {
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            // The declaration is omitted and conformance is Auto so the result is a bare fragment
            // that can be embedded in other XML.
            settings.OmitXmlDeclaration = true;
            settings.ConformanceLevel = ConformanceLevel.Auto;

            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, settings);
            GetSerialization(writer);

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Gets a list of files/folders to purge in xml format using the specified xml writer.
        /// </summary>
        /// <param name="writer">Reference to the current xml writer</param>
        protected void GetSerialization(XmlWriter writer)
        {
            // Layout: PurgeItems > PurgeFileList > Children > PurgeFile, followed by the folder
            // list. LoadSerialization reads the same names.
            writer.WriteStartElement("PurgeItems");
            this.PurgeFiles.GetSerialization(writer);
            this.PurgeFolders.GetSerialization(writer);
            writer.WriteEndElement();
        }

        /// <summary>
        /// Initializes the purge items with the xml document that is passed in.  
        /// <remarks>The <paramref name="serializedData"/> is expected to include the PurgeItems element and is expected to be unencrypted.</remarks>
        /// </summary>
        /// <param name="serializedData"></param>
        public void LoadSerialization(string serializedData)
        {
            XmlDocument doc = new XmlDocument();
            // Expects plain XML; encrypted data must go through Load instead.
            doc.LoadXml(serializedData);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Gets the purge file list of items to be purged.  
        /// <remarks>Note: the <paramref name="node"/> is expected to be the root node of the serialization (PurgeItems)</remarks>
        /// </summary>
        /// <param name="node">Reference to the first node of the xml serialization</param>
        protected void LoadSerialization(XmlNode node)
        {
            //files to purge
            XmlNode children = node.SelectSingleNode("PurgeFileList");
            // Both lists are replaced rather than merged, and a missing PurgeFileList or
            // PurgeFolderList element leaves an empty list.
            this.PurgeFiles = new PurgeFileList();
            if (children != null)
            {
                this.PurgeFiles.LoadSerialization(children);
            }

            //folders to purge
            children = node.SelectSingleNode("PurgeFolderList");
            this.PurgeFolders = new PurgeFolderList();
            if (children != null)
            {
                this.PurgeFolders.LoadSerialization(children);
            }
        }
        #endregion
    }

    /// <summary>
    /// Data class that represents a single data cache file (and its associated informaiton) that will get deleted.
    /// </summary>
    public class PurgeFile
    {
        /// <summary>
        /// ID that identifies the folder type of the data cache file (see FolderTypeID values on the default Data Cache purge form in the AttuneCenterpoint application).
        /// </summary>
        public int FolderTypeID { get; set; }

        /// <summary>
        /// Data cache file name to be deleted.
        /// </summary>
        public string FilePath { get; set; }

        /// <summary>
        /// Instantiates the PurgeFile model with default values for properties.
        /// </summary>
        public PurgeFile()
            : this(0, string.Empty)
        {
            //No-Op
        }

        /// <summary>
        /// Instatiates the PurgeFile model with specified values for properties.
        /// </summary>
        /// <param name="ID">Data Cache folder type ID.</param>
        /// <param name="Name">Data cache filename.</param>
        public PurgeFile(int ID, string Name)
        {
            this.FolderTypeID = ID;
            this.FilePath = Name;
        }

        /// <summary>
        /// Gets the xml serialized node of this instance.
        /// </summary>
        /// <param name="writer">Reference to the current xml writer.</param>
        internal void GetSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("PurgeFile");

            writer.WriteStartElement("FolderTypeID", null);
            writer.WriteString(this.FolderTypeID.ToString(CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("FilePath", null);
            // This returns the same string; the culture has no effect on text.
            writer.WriteString(this.FilePath.ToString(CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteEndElement();
        }

        internal void LoadSerialization(XmlNode node)
        {
            XmlNode childNode = node.SelectSingleNode("FolderTypeID");
            if (childNode != null)
            {
                // A non-numeric value throws. A missing element keeps the current value, which is
                // 0 for a new instance.
                this.FolderTypeID = Convert.ToInt32(childNode.InnerText, CultureInfo.InvariantCulture);
            }

            childNode = node.SelectSingleNode("FilePath");
            if (childNode != null)
            {
                this.FilePath = childNode.InnerText;
            }
        }
    }

    /// <summary>
    /// List of <see cref="PurgeFile"/> items.
    /// </summary>
    public class PurgeFileList : List<PurgeFile>
    {

        /// <summary>
        /// Instatiates the model with and empty list of items.
        /// </summary>
        public PurgeFileList()
            : base()
        {
            //No-Op
        }

        /// <summary>
        /// Gets the xml serialized string representing this instance.
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            settings.ConformanceLevel = ConformanceLevel.Auto;

            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            System.Xml.XmlWriter writer = System.Xml.XmlWriter.Create(sb, settings);
            GetSerialization(writer);

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Gets the xml serialized node of the current instance.
        /// </summary>
        /// <param name="writer">Reference to the current xml writer.</param>
        internal void GetSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("PurgeFileList");

            writer.WriteStartElement("Children");
            foreach (var child in this)
            {
                child.GetSerialization(writer);
            }

            writer.WriteEndElement();

            writer.WriteEndElement();
        }

        /// <summary>
        /// Loads <see cref="PurgeFile"/> items into the list object from an xml serialization.
        /// </summary>
        /// <param name="serialization">Xml containing the serialization of the purge file list.</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);

            // The string overload expects the root element to be PurgeFileList itself.
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Loads the <see cref="PurgeFile"/> items into the list object from an xml serialization.
        /// </summary>
        /// <param name="node">Reference to the current xml node to be parsed.</param>
        public void LoadSerialization(XmlNode node)
        {
            // A Children element is required; without one, childNodes is null and the loop throws.
            XmlNode childNodes = node.SelectSingleNode("Children");
            // Items are appended to any already in the list. Every child node becomes a PurgeFile
            // whatever its name, and one lacking FolderTypeID or FilePath gets 0 and an empty
            // path.
            foreach (XmlNode child in childNodes.ChildNodes)
            {
                var purgeFile = new PurgeFile();
                purgeFile.LoadSerialization(child);
                this.Add(purgeFile);
            }
        }
    }
}
