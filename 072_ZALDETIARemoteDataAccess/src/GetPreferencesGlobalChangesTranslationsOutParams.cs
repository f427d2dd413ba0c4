/*
 * Turns remote-call parameters into XML text and back.
 * GetPreferencesGlobalChangesTranslationsOutParams holds per-configurator preference,
 * global-change and series-change strings with their timestamps and LCID lists, and the two
 * pricing-profile classes carry a user id in and a PricingProfiles object out. Each class writes
 * itself with GetSerialization into a StringBuilder through an XmlWriter built from
 * XmlSettingHelper settings. It reads itself back with LoadSerialization, where the string
 * overload parses a document and hands its root element to the XmlNode overload. A value survives
 * a round trip only when the element name GetSerialization writes matches a case label in the
 * loader's switch.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Xml;
using System.Text;
using ZALDETIA.CommonLibrary;
using System.Globalization;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// Result object whose arrays and dictionaries are each written as their own XML section and
    /// rebuilt section by section on load; nothing in the class ties the length of one array to
    /// another.
    /// </summary>
    public class GetPreferencesGlobalChangesTranslationsOutParams
    {
        /// <summary>
        /// Written as ConfigID children of a configurators element, each using the default Guid
        /// string form that new Guid(string) parses back on load.
        /// </summary>
        public Guid[] Configurators { get; set; }
        /// <summary>
        /// Each entry is written as the text of an xml element, so any markup inside it is escaped
        /// on write and InnerText returns the original text on load.
        /// </summary>
        public string[] Preferences { get; set; }
        public string[] GlobalChanges { get; set; }
        public string[] GlobalSeriesChanges { get; set; }
        /// <summary>
        /// Timestamps are written and parsed with the invariant culture, so the text does not
        /// depend on the culture of the machine that produced it.
        /// </summary>
        public DateTime[] PreferencesLastUpdated { get; set; }
        public DateTime[] GlobalChangesLastUpdated { get; set; }
        public DateTime[] GlobalSeriesChangesLastUpdated { get; set; }

        /// <summary>
        /// Each key becomes a ConfigID element carrying the guid as an attribute, and its list
        /// becomes LCID children in list order; a key with list 1033, 1036 gives two LCID children.
        /// </summary>
        public Dictionary<Guid, List<Int32>> GuidToPrefLCIDs { get; set; }
        public Dictionary<Guid, List<Int32>> GuidToGlobalChangesLCIDs { get; set; }

        /// <summary>
        /// One timestamp per configurator, written as a single DateTime child under a ConfigID
        /// element that carries the guid attribute.
        /// </summary>
        public Dictionary<Guid, DateTime> PreferencesLastUpdatedPerConfig { get; set; }
        public Dictionary<Guid, DateTime> GlobalChangesLastUpdatedPerConfig { get; set; }

        /// <summary>
        /// Starts every array at length one holding the element type's default and every dictionary
        /// empty, so GetSerialization can run on a new object without null checks failing; it then
        /// writes one entry per array section.
        /// </summary>
        public GetPreferencesGlobalChangesTranslationsOutParams()
        {
            Configurators = new Guid[1];
            Preferences = new String[1];
            GlobalChanges = new String[1];
            GlobalSeriesChanges = new String[1];
            PreferencesLastUpdated = new DateTime[1];
            GlobalChangesLastUpdated = new DateTime[1];
            GlobalSeriesChangesLastUpdated = new DateTime[1];

            GuidToPrefLCIDs = new Dictionary<Guid, List<Int32>>();
            GuidToGlobalChangesLCIDs = new Dictionary<Guid, List<Int32>>();

            PreferencesLastUpdatedPerConfig = new Dictionary<Guid, DateTime>();
            GlobalChangesLastUpdatedPerConfig = new Dictionary<Guid, DateTime>();
        }

        /// <summary>
        /// Stores each argument reference as given, without copying, so later changes the caller
        /// makes to these arrays or dictionaries show up in this object and in its serialization.
        /// </summary>
        public GetPreferencesGlobalChangesTranslationsOutParams(Guid[] configurators,
            string[] preferencesList,
            string[] globalChangesList,
            string[] globalSeriesChanges,
            DateTime[] preferencesLastUpdated,
            DateTime[] globalChangesLastUpdatedList,
            DateTime[] globalSeriesChangesLastUpdated,
            Dictionary<Guid, List<Int32>> prefsDictionary,
            Dictionary<Guid, List<Int32>> globalChangesDictionary,
            Dictionary<Guid, DateTime> prefsLastUpdatedDictionary,
            Dictionary<Guid, DateTime> globalChangesLastUpdatedDictionary)
        {
            this.Configurators = configurators;
            this.Preferences = preferencesList;
            this.GlobalChanges = globalChangesList;
            this.GlobalSeriesChanges = globalSeriesChanges;
            this.PreferencesLastUpdated = preferencesLastUpdated;
            this.GlobalChangesLastUpdated = globalChangesLastUpdatedList;
            this.GlobalSeriesChangesLastUpdated = globalSeriesChangesLastUpdated;
            this.GuidToPrefLCIDs = prefsDictionary;
            this.GuidToGlobalChangesLCIDs = globalChangesDictionary;

            this.PreferencesLastUpdatedPerConfig = prefsLastUpdatedDictionary;
            this.GlobalChangesLastUpdatedPerConfig = globalChangesLastUpdatedDictionary;
        }

        public String GetSerialization()
        {
            IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;
            // Uses the same settings helper as the other params classes that write XML, so output
            // formatting is shared.
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();

            StringBuilder builder = new StringBuilder();

            using (XmlWriter writer = System.Xml.XmlWriter.Create(builder, settings))
            {
                // Root element name is written as a literal; the loader does not check it and
                // reads whatever root element it is given.
                writer.WriteStartElement("GetPreferencesGlobalChangesTranslationsOutParams");

                // A null or empty array writes no section at all; on load that section then keeps
                // the length-one default set by the reset in LoadSerialization.
                if (this.Configurators != null && this.Configurators.Length > 0)
                {
                    writer.WriteStartElement("configurators");
                    for (int i = 0; i < this.Configurators.Length; i++)
                    {
                        writer.WriteStartElement("ConfigID");
                        writer.WriteString(this.Configurators[i].ToString());
                        writer.WriteEndElement();
                    }

                    writer.WriteEndElement();
                }

                if (this.Preferences != null && this.Preferences.Length > 0)
                {
                    writer.WriteStartElement("preferencesList");
                    for (int i = 0; i < this.Preferences.Length; i++)
                    {
                        // WriteString escapes reserved characters, so a value such as a<b is
                        // stored as a&lt;b and read back as a<b through InnerText.
                        writer.WriteStartElement("xml");
                        writer.WriteString(this.Preferences[i]);
                        writer.WriteEndElement();
                    }

                    writer.WriteEndElement();
                }

                if (this.GlobalChanges != null && this.GlobalChanges.Length > 0)
                {
                    writer.WriteStartElement("globalChangesList");
                    for (int i = 0; i < this.GlobalChanges.Length; i++)
                    {
                        writer.WriteStartElement("xml");
                        writer.WriteString(this.GlobalChanges[i]);
                        writer.WriteEndElement();
                    }

                    writer.WriteEndElement();
                }

                if (this.GlobalSeriesChanges != null && this.GlobalSeriesChanges.Length > 0)
                {
                    writer.WriteStartElement("globalSeriesChanges");
                    for (int i = 0; i < this.GlobalSeriesChanges.Length; i++)
                    {
                        writer.WriteStartElement("xml");
                        writer.WriteString(this.GlobalSeriesChanges[i]);
                        writer.WriteEndElement();
                    }

                    writer.WriteEndElement();
                }

                if (this.PreferencesLastUpdated != null && this.PreferencesLastUpdated.Length > 0)
                {
                    writer.WriteStartElement("preferencesLastUpdated");
                    for (int i = 0; i < this.PreferencesLastUpdated.Length; i++)
                    {
                        writer.WriteStartElement("dateTime");
                        // ToString with the invariant provider pairs with DateTime.Parse using the
                        // same provider in the loader.
                        writer.WriteString(this.PreferencesLastUpdated[i].ToString(provider));
                        writer.WriteEndElement();
                    }

                    writer.WriteEndElement();
                }

                if (this.GlobalChangesLastUpdated != null && this.GlobalChangesLastUpdated.Length > 0)
                {
                    writer.WriteStartElement("globalChangesLastUpdatedList");
                    for (int i = 0; i < this.GlobalChangesLastUpdated.Length; i++)
                    {
                        writer.WriteStartElement("dateTime");
                        writer.WriteString(this.GlobalChangesLastUpdated[i].ToString(provider));
                        writer.WriteEndElement();
                    }

                    writer.WriteEndElement();
                }

                if (this.GlobalSeriesChangesLastUpdated != null && this.GlobalSeriesChangesLastUpdated.Length > 0)
                {
                    writer.WriteStartElement("globalSeriesChangesLastUpdated");
                    for (int i = 0; i < this.GlobalSeriesChangesLastUpdated.Length; i++)
                    {
                        writer.WriteStartElement("dateTime");
                        writer.WriteString(this.GlobalSeriesChangesLastUpdated[i].ToString(provider));
                        writer.WriteEndElement();
                    }

                    writer.WriteEndElement();
                }

                // Dictionary sections follow the same rule as arrays: null or empty dictionaries
                // are omitted and load back as empty dictionaries.
                if (this.GuidToPrefLCIDs != null && this.GuidToPrefLCIDs.Count > 0)
                {
                    writer.WriteStartElement("prefsDictionary");

                    foreach (Guid guid in this.GuidToPrefLCIDs.Keys)
                    {
                        writer.WriteStartElement("ConfigID");
                        writer.WriteStartAttribute("guid");
                        writer.WriteString(guid.ToString());
                        writer.WriteEndAttribute();

                        // Looks the list up by key on every pass; each LCID is written with
                        // Int32.ToString and read back with Int32.Parse.
                        for (Int32 i = 0; i < this.GuidToPrefLCIDs[guid].Count; i++)
                        {
                            writer.WriteStartElement("LCID");
                            writer.WriteString(this.GuidToPrefLCIDs[guid][i].ToString());
                            writer.WriteEndElement();
                        }


                        // Closes the ConfigID element only after all its LCID children, so the
                        // loader finds the LCIDs as children of the element holding the guid
                        // attribute.
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                if (this.GuidToGlobalChangesLCIDs != null && this.GuidToGlobalChangesLCIDs.Count > 0)
                {
                    writer.WriteStartElement("globalChangesDictionary");

                    foreach (Guid guid in this.GuidToGlobalChangesLCIDs.Keys)
                    {
                        writer.WriteStartElement("ConfigID");
                        writer.WriteStartAttribute("guid");
                        writer.WriteString(guid.ToString());
                        writer.WriteEndAttribute();

                        for (Int32 i = 0; i < this.GuidToGlobalChangesLCIDs[guid].Count; i++)
                        {
                            writer.WriteStartElement("LCID");
                            writer.WriteString(this.GuidToGlobalChangesLCIDs[guid][i].ToString());
                            writer.WriteEndElement();
                        }


                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                // Unlike the LCID dictionaries, each ConfigID here has exactly one DateTime child,
                // which the loader reads through FirstChild.
                if (this.PreferencesLastUpdatedPerConfig != null && this.PreferencesLastUpdatedPerConfig.Count > 0)
                {
                    writer.WriteStartElement("prefsLastUpdatedDictionary");

                    foreach (Guid guid in this.PreferencesLastUpdatedPerConfig.Keys)
                    {
                        writer.WriteStartElement("ConfigID");
                        writer.WriteStartAttribute("guid");
                        writer.WriteString(guid.ToString());
                        writer.WriteEndAttribute();

                        writer.WriteStartElement("DateTime");
                        writer.WriteString(this.PreferencesLastUpdatedPerConfig[guid].ToString(provider));
                        writer.WriteEndElement();

                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                if (this.GlobalChangesLastUpdatedPerConfig != null && this.GlobalChangesLastUpdatedPerConfig.Count > 0)
                {
                    writer.WriteStartElement("globalChangesLastUpdatedDictionary");

                    foreach (Guid guid in this.GlobalChangesLastUpdatedPerConfig.Keys)
                    {
                        writer.WriteStartElement("ConfigID");
                        writer.WriteStartAttribute("guid");
                        writer.WriteString(guid.ToString());
                        writer.WriteEndAttribute();

                        writer.WriteStartElement("DateTime");
                        writer.WriteString(this.GlobalChangesLastUpdatedPerConfig[guid].ToString(provider));
                        writer.WriteEndElement();

                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                writer.WriteEndElement();

                // Pushes buffered output into the builder; the builder is read only after the
                // using block has disposed the writer.
                writer.Flush();
            }

            return builder.ToString();
        }

        /// <summary>
        /// A null or empty string returns without touching any property; otherwise LoadXml parses
        /// the whole text and throws XmlException if it is not well formed.
        /// </summary>
        public void LoadSerialization(string serializedObject)
        {
            if (String.IsNullOrEmpty(serializedObject))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serializedObject);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Does not test rootNode for null, unlike the other loaders, so the caller must pass an
        /// element.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            IFormatProvider provider = CultureInfo.InvariantCulture;

            // Resets every property to the constructor's defaults first, so a section missing from
            // the XML yields a default rather than a value left over from an earlier load or from
            // the constructor with arguments.
            this.Configurators = new Guid[1];
            this.Preferences = new String[1];
            this.GlobalChanges = new String[1];
            this.GlobalSeriesChanges = new String[1];
            this.PreferencesLastUpdated = new DateTime[1];
            this.GlobalChangesLastUpdated = new DateTime[1];
            this.GlobalSeriesChangesLastUpdated = new DateTime[1];
            this.GuidToPrefLCIDs = new Dictionary<Guid, List<int>>();
            this.GuidToGlobalChangesLCIDs = new Dictionary<Guid, List<int>>();
            this.PreferencesLastUpdatedPerConfig = new Dictionary<Guid, DateTime>();
            this.GlobalChangesLastUpdatedPerConfig = new Dictionary<Guid, DateTime>();

            // Only element children of the root are examined, and any element name without a case
            // label is skipped.
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    String nodeName = node.Name;
                    // Fresh index for each section, so every array is filled from position zero.
                    Int32 i = 0;
                    switch (nodeName)
                    {
                        case "configurators":
                            // Sizes the array from the section's child count and fills it in
                            // document order; three ConfigID children give a Guid array of length
                            // three, filled at 0, 1 and 2.
                            this.Configurators = new Guid[node.ChildNodes.Count];
                            foreach (XmlNode child in node)
                            {
                                // new Guid throws FormatException when the text is not a
                                // recognizable guid, which aborts the whole load.
                                this.Configurators[i] = new Guid(child.InnerText);
                                i++;
                            }
                            break;
                        case "preferencesList":
                            // Each child's InnerText becomes one entry; an empty xml element
                            // becomes an empty string.
                            this.Preferences = new String[node.ChildNodes.Count];
                            foreach (XmlNode child in node)
                            {
                                this.Preferences[i] = child.InnerText;
                                i++;
                            }
                            break;
                        case "globalChangesList":
                            this.GlobalChanges = new String[node.ChildNodes.Count];
                            foreach (XmlNode child in node)
                            {
                                this.GlobalChanges[i] = child.InnerText;
                                i++;
                            }
                            break;
                        case "globalSeriesChanges":
                            this.GlobalSeriesChanges = new String[node.ChildNodes.Count];
                            foreach (XmlNode child in node)
                            {
                                this.GlobalSeriesChanges[i] = child.InnerText;
                                i++;
                            }
                            break;
                        case "preferencesLastUpdated":
                            this.PreferencesLastUpdated = new DateTime[node.ChildNodes.Count];
                            foreach (XmlNode child in node)
                            {
                                // Parses with the invariant provider, matching the format
                                // GetSerialization wrote; text in another format can throw
                                // FormatException.
                                this.PreferencesLastUpdated[i] = DateTime.Parse(child.InnerText, provider);
                                i++;
                            }
                            break;
                        case "globalChangesLastUpdatedList":
                            this.GlobalChangesLastUpdated = new DateTime[node.ChildNodes.Count];
                            foreach (XmlNode child in node)
                            {
                                this.GlobalChangesLastUpdated[i] = DateTime.Parse(child.InnerText, provider);
                                i++;
                            }
                            break;
                        case "globalSeriesChangesLastUpdated":
                            this.GlobalSeriesChangesLastUpdated = new DateTime[node.ChildNodes.Count];
                            foreach (XmlNode child in node)
                            {
                                this.GlobalSeriesChangesLastUpdated[i] = DateTime.Parse(child.InnerText, provider);
                                i++;
                            }
                            break;
                        // Each child is expected to be a ConfigID element carrying a guid
                        // attribute, whose own children are LCID elements.
                        case "prefsDictionary":
                            foreach (XmlNode lcidNodes in node)
                            {
                                // Attributes["guid"] is read directly; Dictionary.Add throws
                                // ArgumentException if the same guid appears twice in the section.
                                Guid guid = new Guid(lcidNodes.Attributes["guid"].Value);
                                this.GuidToPrefLCIDs.Add(guid, new List<int>());

                                foreach (XmlNode lcidNode in lcidNodes)
                                {
                                    // Appends in document order, so the list keeps the order in
                                    // which the LCID elements were written.
                                    this.GuidToPrefLCIDs[guid].Add(Int32.Parse(lcidNode.InnerText));
                                }
                            }
                            break;
                        // Same layout and rules as prefsDictionary, filling the global-changes
                        // LCID map instead.
                        case "globalChangesDictionary":
                            foreach (XmlNode lcidNodes in node)
                            {
                                Guid guid = new Guid(lcidNodes.Attributes["guid"].Value);
                                this.GuidToGlobalChangesLCIDs.Add(guid, new List<int>());

                                foreach (XmlNode lcidNode in lcidNodes)
                                {
                                    this.GuidToGlobalChangesLCIDs[guid].Add(Int32.Parse(lcidNode.InnerText));
                                }
                            }

                            break;
                        case "prefsLastUpdatedDictionary":
                            foreach (XmlNode lastUpdatedDateTimeNodes in node)
                            {
                                Guid guid = new Guid(lastUpdatedDateTimeNodes.Attributes["guid"].Value);
                                // Takes the first child of the ConfigID element as the timestamp;
                                // GetSerialization writes a single DateTime element there.
                                DateTime lastUpdatedDateTime = DateTime.Parse(lastUpdatedDateTimeNodes.FirstChild.InnerText, provider);
                            
                                // A repeated guid makes Add throw, as in the LCID sections.
                                this.PreferencesLastUpdatedPerConfig.Add(guid, lastUpdatedDateTime);
                            }

                            break;
                        // Same layout as prefsLastUpdatedDictionary, filling the global-changes
                        // timestamp map.
                        case "globalChangesLastUpdatedDictionary":
                            foreach (XmlNode lastUpdatedDateTimeNodes in node)
                            {
                                Guid guid = new Guid(lastUpdatedDateTimeNodes.Attributes["guid"].Value);
                                DateTime lastUpdatedDateTime = DateTime.Parse(lastUpdatedDateTimeNodes.FirstChild.InnerText, provider);

                                this.GlobalChangesLastUpdatedPerConfig.Add(guid, lastUpdatedDateTime);
                            }

                            break;
                    }
                }
            }
        }
    }

    /// <summary>
    /// A class that defines the input parameters into the GetAllPricingProfiles method
    /// </summary>
    public class GetAllPricingProfilesInputParams
    {
        #region static stuff


        #endregion

        #region private members

        #endregion

        #region constructors

        #endregion

        #region properties
        /// <summary>
        /// Gets and sets the class label name that corresponds the static attribute name.
        /// </summary>
        public const string SerializationName = "GetAllPricingProfilesInputParams";
        public const int SerializationVersion = 1;

        /// <summary>
        /// The userId
        /// </summary>
        public Guid UserId { get; set; }
        #endregion

        #region public methods

        /// <summary>
		/// Serializes the class to xml.
		/// </summary>
		/// <returns>Returns a string that represents the serialized class.</returns>
        public String GetSerialization()
        {
            // Same writer setup as the other params classes: settings from the helper, output
            // collected in a StringBuilder.
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            StringBuilder builder = new StringBuilder();

            using (XmlWriter writer = System.Xml.XmlWriter.Create(builder, settings))
            {
                IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

                // UserId is always written, even when it still holds its default value, so the
                // loader always finds a UserId element in this class's own output.
                writer.WriteStartElement(SerializationName);
                writer.WriteStartElement("UserId");
                writer.WriteString(UserId.ToString());
                writer.WriteEndElement();
                writer.WriteEndElement();
            }

            return builder.ToString();
        }

        /// <summary>
		/// Loads up the class based on the serialized xml string.
		/// </summary>
		/// <param name="xml">string that contains the serialized class </param>
        public void LoadSerialization(string xml)
        {
            // A null or empty string leaves UserId as it was; other text is parsed as a document
            // and its root element passed on.
            if (String.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
		/// Loads up the class based on the parent node of the serialized xml.  This is particularly useful 
		/// when a class XmlNodeType is embedded in other nodes.
		/// </summary>
		/// <param name="rootNode">The XmlNode that contains the serialized class.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            // A null node returns without changing UserId.
            if (rootNode == null)
                return;

            IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    string nodeName = node.Name;
                    switch (nodeName)
                    {
                        case "UserId":
                            // new Guid throws FormatException on malformed text rather than
                            // leaving UserId unchanged.
                            this.UserId = new Guid(node.InnerText);
                            break;
                    }
                }
            }
        }

        #endregion

        #region private methods

        #endregion
    }

    /// <summary>
    /// A class that defines the output parameters from the GetAllPricingProfiles method
    /// </summary>
    public class GetAllPricingProfilesOutputParams
    {
        #region static stuff


        #endregion

        #region private members

        #endregion

        #region constructors
        /// <summary>
        /// Creates an empty PricingProfiles so GetSerialization and LoadSerialization have an
        /// object to call into on a freshly built instance.
        /// </summary>
        public GetAllPricingProfilesOutputParams()
        {
            this.PricingProfiles = new CommonLibrary.Preferences.PricingProfiles();
        }
        #endregion

        #region properties
        /// <summary>
        /// Gets and sets the class label name that corresponds the static attribute name.
        /// </summary>
        public const string SerializationName = "GetAllPricingProfilesOutputParams";
        public const int SerializationVersion = 1;

        /// <summary>
        /// Writes and reads its own content; this class supplies only the outer element around it.
        /// </summary>
        public ZALDETIA.CommonLibrary.Preferences.PricingProfiles PricingProfiles { get; set; }
        #endregion

        #region public methods

        /// <summary>
		/// Serializes the class to xml.
		/// </summary>
		/// <returns>Returns a string that represents the serialized class.</returns>
        public String GetSerialization()
        {
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            StringBuilder builder = new StringBuilder();

            using (XmlWriter writer = System.Xml.XmlWriter.Create(builder, settings))
            {
                IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

                writer.WriteStartElement(SerializationName);
                // PricingProfiles writes straight into the same writer, so its elements land
                // inside this class's root element.
                PricingProfiles.GetSerialization(writer);
                writer.WriteEndElement();
            }

            return builder.ToString();
        }

        /// <summary>
		/// Loads up the class based on the serialized xml string.
		/// </summary>
		/// <param name="xml">string that contains the serialized class </param>
        public void LoadSerialization(string xml)
        {
            // A null or empty string leaves PricingProfiles untouched; other text is parsed and
            // its root element passed on.
            if (String.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
		/// Loads up the class based on the parent node of the serialized xml.  This is particularly useful 
		/// when a class XmlNodeType is embedded in other nodes.
		/// </summary>
		/// <param name="rootNode">The XmlNode that contains the serialized class.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            // A null node returns without changing PricingProfiles.
            if (rootNode == null)
                return;

            IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

            // Every child node of the root, whatever its node type or name, is handed to
            // PricingProfiles, which decides what to read from it.
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                PricingProfiles.LoadSerialization(node);
            }
        }

        #endregion

        #region private methods

        #endregion
    }
}
