using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>Brand Version Information</summary>
    public class BrandVersion
    {
        int m_iPKVersion;
        int m_iBrandPKVersion;
        string m_sBrandName;
        int m_iBrandID;
        int m_iConfiguratorType;
        int m_iSourcePKVersion;
        /// <summary>
        /// Defaults to 0, the value kept when loaded XML has no usable PublishVersion.
        /// </summary>
        private int m_iPublishVersion = 0;
        /// <summary>Constructor</summary>
        public BrandVersion()
        {
            PkFiles = new FileStructList();
            PkPatchFiles = new FileStructList();
            PkUnzippedFiles = new FileStructList();
            PkManualFiles = new FileStructList();
            PkManualPatchFiles = new FileStructList();
        }

        /// <summary>PK version int</summary>
        public int PKVersion
        {
            // Get the PKVersion
            get {return m_iPKVersion;}

            // Set the PKVersion
            set {m_iPKVersion = value; }
        }

        /// <summary>Brand Pk version</summary>
        public int BrandPKVersion
        {
            // Get the BrandPk version
            get {return m_iBrandPKVersion;}

            // Set the Brand Pk version
            set {m_iBrandPKVersion = value; }
        }

        /// <summary>Brand Name</summary>
        public string BrandName
        {
            // Get the BrandName
            get {return m_sBrandName;}

            // Set the BrandName
            set {m_sBrandName = value; }
        }

        /// <summary>Brand ID</summary>
        public int BrandID
        {
            // Get the BrandID
            get {return m_iBrandID;}

            // Set the BrandID
            set {m_iBrandID = value; }
        }

        /// <summary>Configurator type</summary>
        public int ConfiguratorType
        {
            // Get the ConfiguratorType
            get {return m_iConfiguratorType;}

            // Set the ConfiguratorType
            set {m_iConfiguratorType = value; }
        }

        /// <summary>Source PKVersion</summary>
        public int SourcePKVersion
        {
            // Get the SourcePKVersion
            get {return m_iSourcePKVersion;}

            // Set the SourcePKVersion
            set {m_iSourcePKVersion = value; }
        }

        /// <summary>Binary diff version</summary>
        public int BinaryDiffVersion { get; private set; }
        /// <summary>
        /// These file lists are never written by GetSerialization or read by LoadSerialization.
        /// They survive only through Clone.
        /// </summary>
        public FileStructList PkFiles { get; set; }
        public FileStructList PkPatchFiles { get; set; }
        public FileStructList PkUnzippedFiles { get; set; }
        public FileStructList PkManualFiles { get; set; }
        public FileStructList PkManualPatchFiles { get; set; }
        public int PublishVersion
        {
            get { return m_iPublishVersion; }
            set { m_iPublishVersion = value; }
        }
        /// <summary>
        /// Clones the current instance of a BrandVersion.
        /// </summary>
        /// <returns>Cloned instance of the BrandVersion object.</returns>
        public BrandVersion Clone()
        {
            // BinaryDiffVersion has a private setter, so it can only be copied from inside the
            // class. Clone is therefore the only way to keep it on a new instance.
            return new BrandVersion()
            {
                PKVersion = this.PKVersion,
                BrandPKVersion = this.BrandPKVersion,
                BrandName = this.BrandName,
                BrandID = this.BrandID,
                ConfiguratorType = this.ConfiguratorType,
                SourcePKVersion = this.SourcePKVersion,

                PkFiles = (this.PkFiles == null ? null : this.PkFiles.Clone()),
                PkPatchFiles = (this.PkPatchFiles == null ? null : this.PkPatchFiles.Clone()),
                PkUnzippedFiles = (this.PkUnzippedFiles == null ? null : this.PkUnzippedFiles.Clone()),
                PkManualFiles = (this.PkManualFiles == null ? null : this.PkManualFiles.Clone()),
                PkManualPatchFiles = (this.PkManualPatchFiles == null ? null : this.PkManualPatchFiles.Clone()),

                BinaryDiffVersion = this.BinaryDiffVersion,
                PublishVersion = this.PublishVersion
            };
        }

        /// <summary>
        ///  To Get String Serialization of the object.
        /// </summary>
        /// <returns>String of serialized object.</returns>
        public String GetSerialization()
        {
            // Create a String Builder to store Serialized string
            StringBuilder sb = new StringBuilder();

            // Create settings Object
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            // Create an XmlTextWriter Object to Write Serialize string
            XmlWriter xWriter = XmlWriter.Create(sb, settings);

            // Start Root Element
            xWriter.WriteStartElement("BrandVersion");

            // PKVersion
            xWriter.WriteStartElement("PKVersion");
            xWriter.WriteString(this.m_iPKVersion.ToString());
            xWriter.WriteEndElement();

            // BrandPKVersion
            xWriter.WriteStartElement("BrandPKVersion");
            xWriter.WriteString(this.m_iBrandPKVersion.ToString());
            xWriter.WriteEndElement();

            // BrandName
            xWriter.WriteStartElement("BrandName");
            xWriter.WriteString(this.m_sBrandName);
            xWriter.WriteEndElement();

            // BrandID
            xWriter.WriteStartElement("BrandID");
            xWriter.WriteString(this.m_iBrandID.ToString());
            xWriter.WriteEndElement();

            // ConfiguratorType
            xWriter.WriteStartElement("ConfiguratorType");
            xWriter.WriteString(this.m_iConfiguratorType.ToString());
            xWriter.WriteEndElement();

            xWriter.WriteStartElement("SourcePKVersion");
            xWriter.WriteString(this.m_iSourcePKVersion.ToString());
            xWriter.WriteEndElement();

            xWriter.WriteStartElement("BinaryDiffVersion");
            xWriter.WriteString(BinaryDiffVersion.ToString());
            xWriter.WriteEndElement();

            // A PublishVersion of -1 is left out of the XML. Loading that XML then keeps the
            // field's existing value, 0 on a fresh instance, so -1 does not survive a round trip.
            if (this.m_iPublishVersion != -1)
            {
                xWriter.WriteStartElement("PublishVersion");
                xWriter.WriteString(this.m_iPublishVersion.ToString());
                xWriter.WriteEndElement();
            }

            // End Root Element
            xWriter.WriteEndElement();

            // Flush the Writer
            xWriter.Flush();

            // Close the writer

            xWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// To Load values from XML.
        /// </summary>
        /// <param name="sXml">XML to get values from.</param>
        public void LoadSerialization(string sXml)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(sXml);

            XmlNode RootNode = oDoc.DocumentElement;

            LoadSerialization(RootNode);
        }

        /// <summary>
        /// Load values from previously loaded XML document.
        /// </summary>
        /// <param name="node">XmlNode to get values from.</param>
        public void LoadSerialization(XmlNode node)
        {
            // PKVersion
            XmlNode pknode = node.SelectSingleNode("PKVersion");
            // Every element read here except SourcePKVersion, BinaryDiffVersion and PublishVersion
            // must be present; a missing one makes SelectSingleNode return null and InnerText
            // throws. Text that does not parse leaves the field at 0, because TryParse sets its
            // out argument to zero on failure.
            Int32.TryParse(pknode.InnerText, out m_iPKVersion);

            // BrandPKVersion
            pknode = node.SelectSingleNode("BrandPKVersion");
            Int32.TryParse(pknode.InnerText, out m_iBrandPKVersion);

            // BrandName
            pknode = node.SelectSingleNode("BrandName");
            m_sBrandName = pknode.InnerText;

            // BrandID
            pknode = node.SelectSingleNode("BrandID");
            Int32.TryParse(pknode.InnerText, out m_iBrandID);

            // ConfiguratorType
            pknode = node.SelectSingleNode("ConfiguratorType");
            Int32.TryParse(pknode.InnerText, out m_iConfiguratorType);

            // SourcePKVersion
            pknode = node.SelectSingleNode("SourcePKVersion");
            if (pknode != null)
                Int32.TryParse(pknode.InnerText, out m_iSourcePKVersion);

            // BinaryDiffVersion
            pknode = node.SelectSingleNode("BinaryDiffVersion");
            // SourcePKVersion must already be loaded before this step, since both fallbacks below
            // copy it. Reordering these blocks would copy the value left over from before the
            // load.
            if (pknode != null)
            {
                int id;
                // Unparsable text maps to -1 so that it takes the same fallback as an explicit -1.
                // For example "abc" with SourcePKVersion 7 gives BinaryDiffVersion 7.
                if (!int.TryParse(pknode.InnerText, out id))
                    id = -1;
                BinaryDiffVersion = id;
                if (BinaryDiffVersion == -1)
                    // if no serialization, use current source as making
                    // this nothing more than a copy
                    BinaryDiffVersion = SourcePKVersion;
            }
            else
                // needed for updates from before binary diff
                BinaryDiffVersion = SourcePKVersion;

            // A missing or unparsable PublishVersion leaves the current field value in place,
            // which is 0 on a new instance.
            pknode = node.SelectSingleNode("PublishVersion");
            int pubVer;
            if (pknode != null)
            {
                if (Int32.TryParse(pknode.InnerText, out pubVer))
                    m_iPublishVersion = pubVer;
            }
        }
    }
}
