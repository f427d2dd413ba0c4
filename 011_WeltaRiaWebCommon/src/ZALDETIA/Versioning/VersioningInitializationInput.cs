using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Globalization;


namespace ZALDETIA.Versioning
{
    /// <summary>
    /// Message the client sends with its local application and custom versions. Child elements this
    /// version does not know are kept in ConversionData and written back, so data from a newer
    /// sender survives a load and save.
    /// </summary>
    public class VersioningInitializationInput : IVersionConvertable
    {
        /// <summary>
        /// Name of versioned class: "VersioningInitializationInput"
        /// </summary>
        public const string SerializationName = "VersioningInitializationInput";

        /// <summary>
        /// Version number of class represented by object.
        /// </summary>
        public const int SerializationVersion = 1;


        public VersioningInitializationInput()
        {
        }

        #region local versioning

        //client version info
        public string ApplicationVersion { get; set; }
        public string ApplicationCustomVersion { get; set; }
        public bool ForAutoloader { get; set; }

        public string GetSerialization()
        {
            // No XML declaration is written, so the string can sit inside another document. Auto
            // conformance allows the raw fragment written below.
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings()
            {
                Indent = true,
                OmitXmlDeclaration = true,
                ConformanceLevel = ConformanceLevel.Auto,
            };

            // A StringBuilder is more efficient than repeated string concatenation.
            StringBuilder sBuilder = new StringBuilder();
            CultureInfo cInfo = CultureInfo.InvariantCulture;
            // Disposing the writer flushes it into sBuilder, so the builder is read only after the
            // using block ends.
            using (XmlWriter xmlWriter = XmlWriter.Create(sBuilder, xmlWriterSettings))
            {
                xmlWriter.WriteStartElement(VersioningInitializationInput.SerializationName);
                // GetVersionFromSerializedXml looks for this same attribute name and treats a
                // missing or non-numeric value as 1.
                xmlWriter.WriteAttributeString("version", SerializationVersion.ToString());

                if (!string.IsNullOrEmpty(ApplicationVersion) && ApplicationVersion != ApplicationVersioning.DefaultVersionNumber)
                {
                    xmlWriter.WriteStartElement("AppVersion");
                    xmlWriter.WriteString(ApplicationVersion);
                    xmlWriter.WriteEndElement();
                }

                if (!string.IsNullOrEmpty(ApplicationCustomVersion) && ApplicationCustomVersion != ApplicationVersioning.DefaultVersionNumber)
                {
                    xmlWriter.WriteStartElement("AppCustomVersion");
                    xmlWriter.WriteString(ApplicationCustomVersion);
                    xmlWriter.WriteEndElement();
                }

                // Written only when true, as "True"; bool.TryParse accepts it regardless of case.
                // When the element is absent, a fresh object keeps false.
                if (ForAutoloader)
                {
                    xmlWriter.WriteStartElement("ForAutoloader");
                    xmlWriter.WriteString(ForAutoloader.ToString());
                    xmlWriter.WriteEndElement();
                }

                if (!string.IsNullOrEmpty(ConversionData))
                {
                    // Raw text is written unescaped, so it must already be well-formed element
                    // markup, such as the OuterXml collected by LoadSerialization.
                    xmlWriter.WriteRaw(ConversionData);
                }

                xmlWriter.WriteEndElement();
            }

            return sBuilder.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Null or empty input only clears ConversionData and leaves the other properties as
            // they are.
            if (string.IsNullOrEmpty(xml))
            {
                this.ConversionData = string.Empty;
                return;
            }

            XmlDocument doc = new XmlDocument();
            // Malformed XML makes LoadXml throw XmlException before any property is touched.
            doc.LoadXml(xml);
            LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Cleared first so repeated loads into the same object do not pile up unknown
            // elements. Other properties are not reset: one whose element is absent keeps its
            // earlier value.
            this.ConversionData = string.Empty;

            if (rootNode == null)
            {
                return;
            }

            CultureInfo cInfo = CultureInfo.InvariantCulture;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "AppVersion":
                            this.ApplicationVersion = node.InnerText;
                            break;
                        case "AppCustomVersion":
                            this.ApplicationCustomVersion = node.InnerText;
                            break;
                        case "ForAutoloader":
                            bool forAutoloader;
                            // Text that is not a boolean is ignored and the property keeps its
                            // value.
                            if (bool.TryParse(node.InnerText, out forAutoloader))
                            {
                                this.ForAutoloader = forAutoloader;
                            }
                            break;
                        default:
                            // Unknown elements are appended in document order, and
                            // GetSerialization writes them after the known elements, so their
                            // position relative to known elements is not kept.
                            this.ConversionData += node.OuterXml;   //keep any unknown elements
                            break;
                    }
                }
            }
        }


        /// <summary>
        /// Returns the SerializationName.
        /// </summary>
        public string VersioningName
        {
            get { return VersioningInitializationInput.SerializationName; }
        }

        /// <summary>
        /// Returns the SerializationVersion.
        /// </summary>
        public int VersioningNumber
        {
            get { return VersioningInitializationInput.SerializationVersion; }
        }

        /// <summary>
        /// Used the handle conversion data of any future versions of yourself.
        /// </summary>
        public string ConversionData { get; private set; }

        /// <summary>
        /// Mandatory method that returns the serialization with any version overrides automatically handled.
        /// The result is identical to that returned by GetSerialization().
        /// </summary>
        /// <returns></returns>
        public string GetVersionedSerialization()
        {
            // CheckForVersionOverride returns null when versioning is disabled, the mapped version
            // when the server sent one for this name, and 1 otherwise.
            return GetVersionedSerialization(ApplicationVersioning.CheckForVersionOverride(VersioningInitializationInput.SerializationName));
        }

        /// <summary>
        /// Manual method that returns the serialization after passing your targeted version.
        /// The result is identical to that returned by GetSerialization().
        /// </summary>
        /// <param name="targetVersion">Pass the specific version of the data from which to create a serialized string.</param>
        /// <returns></returns>
        public string GetVersionedSerialization(int? targetVersion)
        {
            // Convert, serialize, then revert, in that order, so any field changed for an older
            // format is restored and the object keeps its current values after the call.
            ConvertToPreviousVersion(targetVersion);
            string result = GetSerialization();
            RevertFromPreviousConversion(targetVersion);
            return result;
        }

        /// <summary>
        /// Mandatory method that is called by the parent object, which is directly serializing you for the results serialized string.
        /// Pass the target version with which to reconstruct the serialized string.
        /// </summary>
        /// <param name="previousVersion">Pass the specific version of the data from which to created a serialized string.</param>
        public void ConvertToPreviousVersion(int? previousVersion)
        {
            //Nothing here for now - but if this is called, the conversion code gets executed
            //even for the simplest of conversions.
        }

        /// <summary>
        /// Mandatory method that is called by the parent object, after serialization completes.
        /// Restores data that was temporarily changed just prior to serialization (initiated by calling
        /// ConvertToPreviousVersion(...)).
        /// </summary>
        /// <param name="previousVersion"></param>
        public void RevertFromPreviousConversion(int? previousVersion)
        {
            //Nothing here for now - but if this is called, the conversion code gets executed
            //even for the simplest of conversions.
        }

        #endregion version conversion

    }//class




    /// <summary>
    /// Server reply to VersioningInitializationInput: whether versioning is on, the server
    /// versions, and a serialization version per SerializationName.
    /// ApplicationVersioning.InitializeServerVersioning takes this type.
    /// </summary>
    public class VersioningInitializationOutput : IVersionConvertable
    {
        /// <summary>
        /// Name of versioned class: "VersioningInitializationOutput"
        /// </summary>
        public const string SerializationName = "VersioningInitializationOutput";

        /// <summary>
        /// Version number of class represented by object.
        /// </summary>
        public const int SerializationVersion = 1;


        public VersioningInitializationOutput()
        {
            this.VersioningEnabled = false;
            // Starts empty rather than null. ApplicationVersioning.InitializeServerVersioning
            // keeps this same dictionary as its ServerVersionMapping.
            this.ServerVersionMapping = new Dictionary<string, int>();
        }

        #region local versioning

        //server version info
        public bool VersioningEnabled { get; set; }
        public string ServerVersion { get; set; }
        public string ServerCustomVersion { get; set; }
        public Dictionary<string, int> ServerVersionMapping { get; set; }

        public string GetSerialization()
        {
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings()
            {
                Indent = true,
                OmitXmlDeclaration = true,
                ConformanceLevel = ConformanceLevel.Auto,
            };

            // A StringBuilder is more efficient than repeated string concatenation.
            StringBuilder sBuilder = new StringBuilder();
            CultureInfo cInfo = CultureInfo.InvariantCulture;
            using (XmlWriter xmlWriter = XmlWriter.Create(sBuilder, xmlWriterSettings))
            {
                xmlWriter.WriteStartElement(VersioningInitializationOutput.SerializationName);
                xmlWriter.WriteAttributeString("version", SerializationVersion.ToString());

                // Written only when true. When the element is absent, a fresh object keeps the
                // constructor's false.
                if (this.VersioningEnabled)
                {
                    xmlWriter.WriteStartElement("VersioningEnabled");
                    xmlWriter.WriteString(this.VersioningEnabled.ToString());
                    xmlWriter.WriteEndElement();
                }

                if (!string.IsNullOrEmpty(this.ServerVersion))
                {
                    xmlWriter.WriteStartElement("ServerVersion");
                    xmlWriter.WriteString(this.ServerVersion);
                    xmlWriter.WriteEndElement();
                }

                if (!string.IsNullOrEmpty(this.ServerCustomVersion))
                {
                    xmlWriter.WriteStartElement("ServerCustomVersion");
                    xmlWriter.WriteString(this.ServerCustomVersion);
                    xmlWriter.WriteEndElement();
                }

                // An empty map is left out, so on a fresh object it reads back as the
                // constructor's empty dictionary, not null.
                if (this.ServerVersionMapping != null && this.ServerVersionMapping.Count > 0)
                {
                    xmlWriter.WriteStartElement("ServerMapping");
                    // Writes nested records/record/key/value elements.
                    // VersionInitializationShared.LoadSerialization expects exactly this layout
                    // under ServerMapping.
                    VersionInitializationShared.GetSerialization(xmlWriter, this.ServerVersionMapping);
                    xmlWriter.WriteEndElement();
                }

                if (!string.IsNullOrEmpty(ConversionData))
                {
                    xmlWriter.WriteRaw(ConversionData);
                }

                xmlWriter.WriteEndElement();
            }

            return sBuilder.ToString();
        }

        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
            {
                this.ConversionData = string.Empty;
                return;
            }

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            this.ConversionData = string.Empty;

            if (rootNode == null)
            {
                return;
            }

            CultureInfo cInfo = CultureInfo.InvariantCulture;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "VersioningEnabled":
                            bool versioningEnabled;
                            if (bool.TryParse(node.InnerText, out versioningEnabled))
                            {
                                this.VersioningEnabled = versioningEnabled;
                            }
                            break;
                        case "ServerVersion":
                            this.ServerVersion = node.InnerText;
                            break;
                        case "ServerCustomVersion":
                            this.ServerCustomVersion = node.InnerText;
                            break;
                        case "ServerMapping":
                            // Replaces any earlier map. A key repeated inside the element makes
                            // Dictionary.Add throw ArgumentException, and the load stops partway.
                            this.ServerVersionMapping = new Dictionary<string, int>();
                            VersionInitializationShared.LoadSerialization(node, this.ServerVersionMapping);
                            break;
                    
                        default:
                            this.ConversionData += node.OuterXml;   //keep any unknown elements
                            break;
                    }
                }
            }
        }


        /// <summary>
        /// Returns the SerializationName.
        /// </summary>
        public string VersioningName
        {
            get { return VersioningInitializationOutput.SerializationName; }
        }

        /// <summary>
        /// Returns the SerializationVersion.
        /// </summary>
        public int VersioningNumber
        {
            get { return VersioningInitializationOutput.SerializationVersion; }
        }

        /// <summary>
        /// Used the handle conversion data of any future versions of yourself.
        /// </summary>
        public string ConversionData { get; private set; }

        /// <summary>
        /// Mandatory method that returns the serialization with any version overrides automatically handled.
        /// The result is identical to that returned by GetSerialization().
        /// </summary>
        /// <returns></returns>
        public string GetVersionedSerialization()
        {
            return GetVersionedSerialization(ApplicationVersioning.CheckForVersionOverride(VersioningInitializationOutput.SerializationName));
        }

        /// <summary>
        /// Manual method that returns the serialization after passing your targeted version.
        /// The result is identical to that returned by GetSerialization().
        /// </summary>
        /// <param name="targetVersion">Pass the specific version of the data from which to create a serialized string.</param>
        /// <returns></returns>
        public string GetVersionedSerialization(int? targetVersion)
        {
            ConvertToPreviousVersion(targetVersion);
            string result = GetSerialization();
            RevertFromPreviousConversion(targetVersion);



            return result;
        }

        /// <summary>
        /// Mandatory method that is called by the parent object, which is directly serializing you for the results serialized string.
        /// Pass the target version with which to reconstruct the serialized string.
        /// </summary>
        /// <param name="previousVersion">Pass the specific version of the data from which to created a serialized string.</param>
        public void ConvertToPreviousVersion(int? previousVersion)
        {
            //Nothing here for now - but if this is called, the conversion code gets executed
            //even for the simplest of conversions.
        }

        /// <summary>
        /// Mandatory method that is called by the parent object, after serialization completes.
        /// Restores data that was temporarily changed just prior to serialization (initiated by calling
        /// ConvertToPreviousVersion(...)).
        /// </summary>
        /// <param name="previousVersion"></param>
        public void RevertFromPreviousConversion(int? previousVersion)
        {
            //Nothing here for now - but if this is called, the conversion code gets executed
            //even for the simplest of conversions.
        }

        #endregion version conversion

    }//class


    /// <summary>
    /// If the inner classes need their own specific versioning, we can implement that later as needed.
    /// For now, this class is just needed to keep the code DRY.
    /// </summary>
    static class VersionInitializationShared
    {
        /// <summary>
        /// Example: { "A": 2 } becomes
        /// &lt;records&gt;&lt;record&gt;&lt;key&gt;A&lt;/key&gt;&lt;value&gt;2&lt;/value&gt;&lt;/record&gt;&lt;/records&gt;.
        /// A null or empty map writes nothing.
        /// </summary>
        public static void GetSerialization(XmlWriter xmlWriter, Dictionary<string, int> versionMapping)
        {
            if (versionMapping != null && versionMapping.Count > 0)
            {
                xmlWriter.WriteStartElement("records");
                foreach (KeyValuePair<string, int> kvp in versionMapping)
                {
                    xmlWriter.WriteStartElement("record");
                    xmlWriter.WriteStartElement("key");
                    xmlWriter.WriteString(kvp.Key);
                    xmlWriter.WriteEndElement();
                    xmlWriter.WriteStartElement("value");
                    xmlWriter.WriteString(kvp.Value.ToString());
                    xmlWriter.WriteEndElement();

                    xmlWriter.WriteEndElement();
                }
                xmlWriter.WriteEndElement();
            }
        }

        public static void LoadSerialization(XmlNode rootNode, Dictionary<string, int> versionMapping)
        {
            // No dictionary is created here, so the caller must pass one; with null, nothing is
            // loaded.
            if (rootNode == null || versionMapping == null)
            {
                return;
            }

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    // Only "records" children are read. Any other element under the mapping is
                    // dropped and is not kept in ConversionData.
                    if (node.Name == "records")
                    {
                        // A record with no key element, an empty key, or a value that is not an
                        // integer is skipped without error.
                        foreach (XmlNode recordNode in node.ChildNodes)
                        {
                            string key = null;
                            int? version = null;

                            XmlNode subNode = recordNode.SelectSingleNode("key");
                            if (subNode != null)
                            {
                                key = subNode.InnerText;
                            }

                            subNode = recordNode.SelectSingleNode("value");
                            if (subNode != null)
                            {
                                int temp;
                                if (int.TryParse(subNode.InnerText, out temp))
                                {
                                    version = temp;
                                }
                            }

                            if (!string.IsNullOrEmpty(key) && version != null)
                            {
                                // Add throws ArgumentException on a duplicate key, including a key
                                // already in the passed dictionary.
                                versionMapping.Add(key, version.Value);
                            }
                        }
                    }
                }
            }
        }

    }//class
}//namespace
