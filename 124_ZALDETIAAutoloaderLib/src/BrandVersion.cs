/*
 * Describes one brand's package versions and writes or reads its scalar settings as a BrandVersion
 * XML element. GetSerialization writes each value as a child element with text content, leaving
 * out PublishVersion when it is -1. LoadSerialization reads them back, parsing numbers with
 * TryParse so unreadable text becomes 0, and fills defaults for the elements that may be absent.
 * The five file lists are created empty by the constructor and copied by Clone, but are never
 * written to or read from the XML. BrandVersionList serializes its entries through these methods.
 */
using System;
using System.Text;
using System.Xml;
using System.IO;

namespace ZALDETIA.AutoloaderLib
{
    public class BrandVersion
    {
        private int m_iPKVersion = 0;
        private int m_iBrandPKVersion = 0;
        private string m_sBrandName;
        private int m_iBrandID = 0;
        private int m_iConfiguratorType = 0;
        private int m_iSourcePKVersion = 0;
        /// <summary>
        /// No initializer, so 0 until set or loaded; GetSerialization treats only -1 as
        /// do-not-publish, so a fresh instance writes a PublishVersion element of 0.
        /// </summary>
        private int m_iPublishVersion;

        private bool m_bCanPurge = false; 

        public BrandVersion()
        {
            // Every list starts empty rather than null; Clone keeps a null list null, since the
            // public setters may set one to null.
            PkFiles = new FileStructList();
            PkPatchFiles = new FileStructList();
            PkUnzippedFiles = new FileStructList();
            PkManualFiles = new FileStructList();

            //patch files
            PkManualPatchFiles = new FileStructList();
        }
       

        public int PKVersion
        {
            get { return m_iPKVersion; }
            set { m_iPKVersion = value; }
        }

        public int BrandPKVersion
        {
            get { return m_iBrandPKVersion; }
            set { m_iBrandPKVersion = value; }
        }

        public string BrandName
        {
            get { return m_sBrandName; }
            set { m_sBrandName = value; }
        }

        public int BrandID
        {
            get { return m_iBrandID; }
            set { m_iBrandID = value; }
        }

        public int ConfiguratorType
        {
            get { return m_iConfiguratorType; }
            set { m_iConfiguratorType = value; }
        }

        /// <summary>
        /// Gets the source PK version that should be used to generate the list of files needed for the update
        /// </summary>
        public int SourcePKVersion
        {
            get { return m_iSourcePKVersion; }
            set { m_iSourcePKVersion = value; }
        }

        /// <summary>
        /// Gets the source PK version that should be used when comparing against the current file system
        /// when generating a list of new/changed files.
        /// </summary>
        public int BinaryDiffVersion { get; private set; }

        public FileStructList PkFiles { get; set; }

        public FileStructList PkPatchFiles { get; set; }

        public FileStructList PkUnzippedFiles { get; set; }

        public FileStructList PkManualFiles { get; set; }

        public FileStructList PkManualPatchFiles { get; set; }
        
        /// <summary>
        /// defines the version number that this brand should publish.
        /// -1 means do not publish at all
        /// </summary>
        public int PublishVersion
        {
            get { return m_iPublishVersion; }
            set { m_iPublishVersion = value; }
        }

        /// <summary>
        /// Purge setting of FALSE means that the brand can NOT be purged no matter what.
        /// </summary>
        public bool CanPurge
        {
            get { return m_bCanPurge; }
            set { m_bCanPurge = value; }
        }

        /// <summary>
        /// Copies every property, cloning each file list through FileStructList.Clone;
        /// BinaryDiffVersion can be assigned here because its private setter is visible inside the
        /// class.
        /// </summary>
        public BrandVersion Clone()
        {
            BrandVersion brandVersion = new BrandVersion
            {
                PKVersion = this.PKVersion,
                BrandPKVersion = this.BrandPKVersion,
                BrandName = this.BrandName,
                BrandID = this.BrandID,
                ConfiguratorType = this.ConfiguratorType,
                SourcePKVersion = this.SourcePKVersion,
                PkFiles = this.PkFiles == null ? null : this.PkFiles.Clone(),
                PkPatchFiles = this.PkPatchFiles == null ? null : this.PkPatchFiles.Clone(),
                PkUnzippedFiles = this.PkUnzippedFiles == null ? null : this.PkUnzippedFiles.Clone(),
                PkManualFiles = this.PkManualFiles == null ? null : this.PkManualFiles.Clone(),
                PkManualPatchFiles = this.PkManualPatchFiles == null ? null : this.PkManualPatchFiles.Clone(),
                BinaryDiffVersion = this.BinaryDiffVersion,
                PublishVersion = this.PublishVersion,
                CanPurge = this.CanPurge
            };
            return brandVersion;
        }

        public string GetSerialization()
        {
            StringBuilder sw = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true; // write XML w/o preceding <?xml version="1.0" encoding="utf-8" ?> tag

            System.Xml.XmlWriter writer = XmlWriter.Create(sw, xmlWriterSettings);
            writer.WriteStartElement("BrandVersion");
            writer.WriteStartElement("PKVersion");
            writer.WriteString(m_iPKVersion.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("BrandPKVersion");
            writer.WriteString(m_iBrandPKVersion.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("BrandName");
            // WriteString escapes markup characters in the name; a null BrandName writes an empty
            // element, which loads back as an empty string rather than null.
            writer.WriteString(m_sBrandName);
            writer.WriteEndElement();

            writer.WriteStartElement("BrandID");
            writer.WriteString(m_iBrandID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ConfiguratorType");
            writer.WriteString(m_iConfiguratorType.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("SourcePKVersion");
            writer.WriteString(m_iSourcePKVersion.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("BinaryDiffVersion");
            writer.WriteString(this.BinaryDiffVersion.ToString());
            writer.WriteEndElement();
            // -1 is signalled by leaving the element out entirely; on load a missing
            // PublishVersion element leaves the field as it was.
            if (m_iPublishVersion != -1)
            {
                writer.WriteStartElement("PublishVersion");
                writer.WriteString(m_iPublishVersion.ToString());
                writer.WriteEndElement();
            }

            writer.WriteStartElement("CanPurge");
            // bool.ToString writes True or False, which bool.TryParse accepts in any letter case
            // on load.
            writer.WriteString(m_bCanPurge.ToString());
            writer.WriteEndElement();

            writer.WriteEndElement();

            writer.Flush();
            writer.Close();
            return sw.ToString();
        }

        /// <summary>
        /// The string must hold a single BrandVersion element as the document root; LoadXml throws
        /// XmlException on malformed text.
        /// </summary>
        public void LoadSerialization(string sXml)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXml);

            LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            // PKVersion, BrandPKVersion, BrandName, BrandID and ConfiguratorType are required: a
            // missing element makes SelectSingleNode return null, and the InnerText access throws
            // NullReferenceException. TryParse writes 0 into the field when the text is not a
            // number.
            XmlNode oPKVersion = node.SelectSingleNode("PKVersion");
            int.TryParse(oPKVersion.InnerText, out m_iPKVersion);

            XmlNode oBrandPKVersion = node.SelectSingleNode("BrandPKVersion");
            int.TryParse(oBrandPKVersion.InnerText, out m_iBrandPKVersion);

            XmlNode oBrandName = node.SelectSingleNode("BrandName");
            m_sBrandName = oBrandName.InnerText;

            XmlNode oBrandID = node.SelectSingleNode("BrandID");
            int.TryParse(oBrandID.InnerText, out m_iBrandID);

            XmlNode oConfiguratorType = node.SelectSingleNode("ConfiguratorType");
            int.TryParse(oConfiguratorType.InnerText, out m_iConfiguratorType);

            // SourcePKVersion is optional; when it is absent the field keeps its current value. It
            // must be read before BinaryDiffVersion, which falls back to it.
            XmlNode oSourcePKVersion = node.SelectSingleNode("SourcePKVersion");
            if (oSourcePKVersion != null)
            {
                int.TryParse(oSourcePKVersion.InnerText, out m_iSourcePKVersion);
            }

            // Example: SourcePKVersion 12 with BinaryDiffVersion text -1, abc or no element at all
            // gives BinaryDiffVersion 12; text 9 gives 9.
            XmlNode oBinaryDiffVersion = node.SelectSingleNode("BinaryDiffVersion");
            if (oBinaryDiffVersion != null)
            {
                int iTest;
                if (!Int32.TryParse(oBinaryDiffVersion.InnerText, out iTest))
                {
                    iTest = -1;
                }
                this.BinaryDiffVersion = iTest;
                // A BinaryDiffVersion of -1 (or an unreadable one) falls back to SourcePKVersion.
                if (this.BinaryDiffVersion == -1)
                {
                    this.BinaryDiffVersion = SourcePKVersion;
                }
            }
            else
            {
                this.BinaryDiffVersion = SourcePKVersion;
            }

            // Keeps the current value when the element is missing or its text is not an integer,
            // instead of writing 0 as the required fields do.
            XmlNode oPublishVersion = node.SelectSingleNode("PublishVersion");
            int temp;
            if ((oPublishVersion != null) && (int.TryParse(oPublishVersion.InnerText, out temp)))
            {
                m_iPublishVersion = temp;
            }

            //Purge settings default to false

            this.m_bCanPurge = false;
            // Reset to false first so that reloading into an instance that had CanPurge true
            // cannot keep it when the element is absent; unparsable text also ends as false.
            XmlNode oCanPurge = node.SelectSingleNode("CanPurge");
            if (oCanPurge != null)
            {
                bool bValue = false;
                bool.TryParse(oCanPurge.InnerText, out bValue);
                m_bCanPurge = bValue;
            }
        }
    }
}
