using System;

namespace ZALDETIA.Autoloader.Versioning
{
    /// <summary>
    /// Data Transfer Object for ApplicationVersioning.Initialize()
    /// Encapsulates the versioning information when serialized in the .trdb,
    /// and ApplicationVersioning convenience methods.
    /// </summary>
    public class VersioningInitializationInput : IVersionConvertable
    {
        #region constructor
        public VersioningInitializationInput() { }
        #endregion
        #region properties
        /// <summary>
        /// The full ApplicationVersion
        /// </summary>
        public string ApplicationVersion { get; set; }
        public string ApplicationCustomVersion { get; set; }
        public bool ForAutoloader { get; set; }
        #endregion
        #region SerializableVersion

        /// <summary>
        /// SerializationName is the root element name, and SerializationVersion is written as its
        /// version attribute. LoadSerialization does not read that attribute.
        /// </summary>
        public const string SerializationName = "VersioningInitializationInput";
        public const int SerializationVersion = 1;

        public string GetSerialization()
        {
            System.Xml.XmlWriterSettings XWSettings = new System.Xml.XmlWriterSettings();
            XWSettings.Indent = true;
            XWSettings.OmitXmlDeclaration = true;
            XWSettings.ConformanceLevel = System.Xml.ConformanceLevel.Auto;
            //new empty string for the serialization
            System.Text.StringBuilder SBResult = new System.Text.StringBuilder();

            //start writing the string
            using (System.Xml.XmlWriter XWSerializer = System.Xml.XmlWriter.Create(SBResult, XWSettings))
            {
                System.Globalization.CultureInfo cultInfo = System.Globalization.CultureInfo.InvariantCulture;
                XWSerializer.WriteStartElement(SerializationName);
                XWSerializer.WriteAttributeString("version", SerializationVersion.ToString());

                // <AppVersion>
                if ((!string.IsNullOrEmpty(ApplicationVersion)) && (ApplicationVersion != "0.0.0.0"))
                {
                    XWSerializer.WriteStartElement("AppVersion");
                    XWSerializer.WriteString(ApplicationVersion);
                    XWSerializer.WriteEndElement();

                }
                if ((!string.IsNullOrEmpty(ApplicationCustomVersion)) && (ApplicationCustomVersion != "0.0.0.0"))
                {
                    // <AppCustomVersion>
                    XWSerializer.WriteStartElement("AppCustomVersion");
                    XWSerializer.WriteString(ApplicationCustomVersion);
                    XWSerializer.WriteEndElement();

                }
                // A false value is left out of the output, so only "True" is ever written for
                // ForAutoloader.
                if (ForAutoloader)
                {
                    // <ForAutoloader>
                    XWSerializer.WriteStartElement("ForAutoloader");
                    XWSerializer.WriteString(ForAutoloader.ToString());
                    XWSerializer.WriteEndElement();

                }

                // Write the unknown data
                if (!string.IsNullOrEmpty(ConversionData)) XWSerializer.WriteRaw(ConversionData);

                // </VersioningInitializationInput>
                XWSerializer.WriteEndElement();
            }
            return SBResult.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Empty input only clears ConversionData, and the other properties keep their values.
            if (string.IsNullOrEmpty(xml)) { ConversionData = string.Empty; return; }

            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.LoadXml(xml);

            LoadSerialization(xmlDoc.DocumentElement);
        }

        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            // Cleared first so repeated loads do not pile up old unknown elements. Known
            // properties are set only when their element is present.
            ConversionData = string.Empty;
            if (rootNode == null) return;

            System.Globalization.CultureInfo cultInfo = System.Globalization.CultureInfo.InvariantCulture;

            bool boolTemp;
            foreach (System.Xml.XmlNode curnode in rootNode.ChildNodes)
            {
                // Text, comments and whitespace under the root are skipped and are not kept in
                // ConversionData.
                if (curnode.NodeType != System.Xml.XmlNodeType.Element) continue;
                switch (curnode.Name)
                {
                    
                    case "AppVersion":
                        ApplicationVersion = curnode.InnerText;
                        break;
                    case "AppCustomVersion":
                        ApplicationCustomVersion = curnode.InnerText;
                        break;
                    case "ForAutoloader":
                        // Unparseable text leaves ForAutoloader unchanged rather than resetting
                        // it.
                        if (bool.TryParse(curnode.InnerText, out boolTemp))
                        {
                            ForAutoloader = boolTemp;
                        }
                        break;
                    // Unknown elements are written back after the known ones. Their content
                    // survives a round trip, but their position among the known elements may
                    // change.
                    default:

                        //save the unrecognized data for reconstitution when serializing. 
                        //This prevents data loss in filtered autoloaders.
                        ConversionData += curnode.OuterXml;
                        break;
                }
            }
        }

        #endregion

        #region IVersionConvertable
        public string VersioningName
        {
            get
            {
                return VersioningInitializationInput.SerializationName;
            }
        }

        public int VersioningNumber
        {
            get
            {
                return SerializationVersion;
            }
        }

        /// <summary>
        /// Raw markup of the elements this version does not recognise, written back verbatim by
        /// GetSerialization.
        /// </summary>
        public string ConversionData { get; private set; }

        public string GetVersionedSerialization()
        {
            // The target version is whatever ApplicationVersioning.CheckForVersionOverride returns
            // for this serialization name. Null means least-common-denominator.
            return GetVersionedSerialization(ApplicationVersioning.CheckForVersionOverride(VersioningInitializationInput.SerializationName));
        }

        /// <summary>
        /// Gets the serialization of this object that conforms to the specified version.
        /// </summary>
        /// <param name="targetVersion">The target version of the serialization string.
        /// Null denotes the least-common-denominator.</param>
        public string GetVersionedSerialization(int? targetVersion)
        {
            // Convert, serialize, then revert, so the object holds its current-version values
            // again after the call. Both steps do nothing for this type.
            ConvertToPreviousVersion(targetVersion);
            string result = GetSerialization();
            RevertFromPreviousConversion(targetVersion);
            return result;
        }

        /// <summary>
        /// Converts the properties of this VersioningInitializationInput so that they are able to
        /// be properly serialized for users of the specified version.
        /// </summary>
        /// <param name="previousVersion">The target version for which the object should be converted.
        /// Null denotes the least-common-denominator.</param>
        public void ConvertToPreviousVersion(int? previousVersion)
        {
            //not needed for this serialization
        }

        /// <summary>
        /// Unconverts this component from its converted state once it has been converted to a
        /// previous version.
        /// </summary>
        /// <param name="previousVersion">The target version for which this object was converted.
        /// Null denotes the least-common-denominator.</param>
        public void RevertFromPreviousConversion(int? previousVersion)
        {
            //not needed for this serialization
        }
        #endregion
    }
}
