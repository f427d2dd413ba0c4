/*
 * Models units as XML-serializable objects. A FENMEROUnit carries an ID, case-insensitive
 * name/value pairs, a list of child FENMEROBaseUnit items and a list of FENMEROMullLocation
 * entries. Each list type wraps its items in its own named element with an optional Collection
 * child. Writing goes top-down: each object opens its element and calls its children's
 * GetSerialization on the same XmlWriter, and the string overloads wrap that in a writer over a
 * StringBuilder using XmlSettingHelper settings. Reading mirrors this, each list being handed the
 * parent of its own element and searching it by name. No load clears existing contents, so loading
 * into a used object adds to what is already there.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This is a list of all units that have no child units and are defined like FENMEROUnit objects except they don't have any child units or mulling locations.
    /// </summary>
    public class FENMEROBaseUnits : List<FENMEROBaseUnit>
    {
        #region Methods
        /// <summary>
        /// Joins each unit's display text with an extra line break after it. Each unit's text
        /// already ends in a line break, so units come out separated by a blank line. An empty list
        /// gives an empty string.
        /// </summary>
        public string GetDisplay()
        {
            StringBuilder builder = new StringBuilder();
            foreach (FENMEROBaseUnit baseUnit in this)
            {
                builder.AppendLine(baseUnit.GetDisplay());
            }
            return builder.ToString();
        }

        /// <summary>
        /// FENMEROUnit uses this to decide whether to write a Units element at all.
        /// </summary>
        public bool HasData()
        {
            return this.Count > 0;
        }

        /// <summary>
        /// The writer is flushed and closed before strBuilder is read, because XmlWriter buffers
        /// its output and the StringBuilder holds only what has been pushed to it.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder strBuilder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());
            this.GetSerialization(writer);
            writer.Flush();
            writer.Close();

            return strBuilder.ToString();
        }

        /// <summary>
        /// The FENMEROBaseUnits element is always written, even for an empty list, while Collection
        /// is written only when there is at least one unit. Items are written with addParentNode
        /// true, so they appear as FENMEROUnit elements rather than under a base-unit name.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // Opening FENMEROBaseUnits element
            myXmlTextWriter.WriteStartElement("FENMEROBaseUnits");

            CultureInfo oCI = CultureInfo.InvariantCulture;

            #region Collection
            if (this.Count > 0)
            {
                // Opening Collection element
                myXmlTextWriter.WriteStartElement("Collection");

                foreach (FENMEROBaseUnit obj in this)
                {
                    obj.GetSerialization(myXmlTextWriter, true);
                }

                // Closing Collection element
                myXmlTextWriter.WriteEndElement();
            }
            #endregion

            // Closing FENMEROBaseUnits Element
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Accepts text whose root is either the FENMEROBaseUnits element itself or a wrapper
        /// around it. When the root is FENMEROBaseUnits, the whole XmlDocument is passed so that
        /// the root shows up as a child of the node given; otherwise the root is passed and
        /// searched for a FENMEROBaseUnits child. Example: the output of GetSerialization() has
        /// root FENMEROBaseUnits, so the document node is passed.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument XMLDoc = new XmlDocument();
            XMLDoc.LoadXml(serialization);
            this.LoadSerialization(XMLDoc.DocumentElement.Name == "FENMEROBaseUnits" ? (XmlNode)XMLDoc : XMLDoc.DocumentElement);
        }

        /// <summary>
        /// The node given is the parent of the FENMEROBaseUnits element, such as a unit's Units
        /// element, not the FENMEROBaseUnits element itself.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            CultureInfo oCI = CultureInfo.InvariantCulture;

            // Every FENMEROBaseUnits child is opened, not just the first, so several such elements
            // under one parent all add to this list.
            for (int childLoop = 0; childLoop < node.ChildNodes.Count; childLoop++)
            {
                // Get next child
                XmlNode xmlNode = node.ChildNodes[childLoop];
                if (xmlNode.NodeType == XmlNodeType.Element && xmlNode.Name == "FENMEROBaseUnits")
                {
                    for (int innerLoop = 0; innerLoop < xmlNode.ChildNodes.Count; innerLoop++)
                    {
                        // Get next child
                        XmlNode innerXmlNode = xmlNode.ChildNodes[innerLoop];
                        // Any element other than Collection under FENMEROBaseUnits is ignored.
                        if (innerXmlNode.NodeType == XmlNodeType.Element && innerXmlNode.Name == "Collection")
                        {
                            #region Collection
                            for (int collectionLoop = 0; collectionLoop < innerXmlNode.ChildNodes.Count; collectionLoop++)
                            {
                                // Get next child
                                XmlNode value = innerXmlNode.ChildNodes[collectionLoop];
                                // The items are written as FENMEROUnit elements, and FENMEROBaseUnit reads
                                // only their ID and NameValues.
                                FENMEROBaseUnit obj = new FENMEROBaseUnit();
                                obj.LoadSerialization(value);
                                // Units are appended in document order after whatever the list
                                // already holds.
                                this.Add(obj);
                            }
                            #endregion // Collection
                        }
                    }
                }
            }
        }
        #endregion
    }

    public class FENMEROUnits : List<FENMEROUnit>
    {
        #region Methods
        /// <summary>
        /// Each FENMEROUnit's display includes its mull locations and sub-units, so the text covers
        /// the whole tree under each unit.
        /// </summary>
        public string GetDisplay()
        {
            StringBuilder builder = new StringBuilder();
            foreach (FENMEROUnit unit in this)
            {
                builder.AppendLine(unit.GetDisplay());
            }
            return builder.ToString();
        }

        public bool HasData()
        {
            return (this.Count > 0);
        }

        /// <summary>
        /// The standalone text has FENMEROUnits as root, which LoadSerialization(string) recognises
        /// and reads back.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder strBuilder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());
            this.GetSerialization(writer);
            writer.Flush();
            writer.Close();

            return strBuilder.ToString();
        }

        /// <summary>
        /// Same layout as FENMEROBaseUnits: a FENMEROUnits element whose Collection child is written only
        /// when the list is not empty.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // Opening FENMEROUnits element
            myXmlTextWriter.WriteStartElement("FENMEROUnits");

            CultureInfo oCI = CultureInfo.InvariantCulture;

            #region Collection
            if (this.Count > 0)
            {
                // Opening Collection element
                myXmlTextWriter.WriteStartElement("Collection");

                foreach (FENMEROUnit obj in this)
                {
                    // Written with addParentNode true, so each unit gets its own FENMEROUnit
                    // element holding its ID, NameValues, Units and Mulling.
                    obj.GetSerialization(myXmlTextWriter, true);
                }

                // Closing Collection element
                myXmlTextWriter.WriteEndElement();
            }
            #endregion

            // Closing FENMEROUnits Element
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// As in FENMEROBaseUnits, the document node is passed when the root is FENMEROUnits, so
        /// the root appears as a child; any other root is treated as the parent of a FENMEROUnits
        /// element.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument XMLDoc = new XmlDocument();
            XMLDoc.LoadXml(serialization);
            this.LoadSerialization(XMLDoc.DocumentElement.Name == "FENMEROUnits" ? (XmlNode)XMLDoc : XMLDoc.DocumentElement);
        }

        /// <summary>
        /// The node given is the parent of the FENMEROUnits element, such as the line's Units element.
        /// Units are added to the list and the list is not cleared first.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            CultureInfo oCI = CultureInfo.InvariantCulture;

            for (int childLoop = 0; childLoop < node.ChildNodes.Count; childLoop++)
            {
                // Get next child
                XmlNode xmlNode = node.ChildNodes[childLoop];
                // Only children named FENMEROUnits are opened. A node passed in that is itself the
                // FENMEROUnits element finds nothing, because its own name is never checked.
                if (xmlNode.NodeType == XmlNodeType.Element && xmlNode.Name == "FENMEROUnits")
                {
                    for (int innerLoop = 0; innerLoop < xmlNode.ChildNodes.Count; innerLoop++)
                    {
                        // Get next child
                        XmlNode innerXmlNode = xmlNode.ChildNodes[innerLoop];
                        if (innerXmlNode.NodeType == XmlNodeType.Element)
                        {
                            switch (innerXmlNode.Name)
                            {
                                // Only a Collection element is read. Other elements under FENMEROUnits
                                // are ignored.
                                default:
                                    #region Collection
                                    if (innerXmlNode.Name == "Collection")
                                    {
                                        // Get the collection
                                        for (int collectionLoop = 0; collectionLoop < innerXmlNode.ChildNodes.Count; collectionLoop++)
                                        {
                                            // Get next child
                                            XmlNode value = innerXmlNode.ChildNodes[collectionLoop];
                                            // As in FENMEROBaseUnits, every child of Collection
                                            // becomes a unit, whatever its node type.
                                            FENMEROUnit obj = new FENMEROUnit();
                                            // FENMEROUnit.LoadSerialization reads the item's ID
                                            // and NameValues through the base class, then its
                                            // Units and Mulling children.
                                            obj.LoadSerialization(value);
                                            this.Add(obj);
                                        }
                                    }
                                    #endregion // Collection
                                    break;
                            } // Switch
                        }
                    }
                }
            }
        }
        #endregion // Methods
    }


    /// <summary>
    /// This class has no child units and mulling locations and is defined by FENMEROUnit except without the child units and mulling locations.
    /// </summary>
    public class FENMEROBaseUnit
    {
        #region Constructor
        /// <summary>
        /// NameValues is created here and has a private setter, so it is never null and callers
        /// fill the existing dictionary rather than replace it.
        /// </summary>
        public FENMEROBaseUnit()
        {
            this.NameValues = new FENMERONameValueDictionary();
        }
        #endregion

        #region Properties
        /// <summary>
        /// Written as the ID element's text. A null Id still writes an ID element with no content,
        /// which reads back as an empty string rather than null.
        /// </summary>
        public string Id { set; get; }
        public FENMERONameValueDictionary NameValues { private set; get; }
        #endregion

        #region Methods
        /// <summary>
        /// Produces one line with the ID, then one line per name/value pair in dictionary
        /// enumeration order. Example: Id "7" with pair Size=10 gives "UnitID=7" and "Name=Size
        /// Value=10" on separate lines.
        /// </summary>
        public virtual string GetDisplay()
        {
            StringBuilder builder = new StringBuilder();
            builder.AppendLine("UnitID=" + this.Id);
            foreach (KeyValuePair<string, string> nameValue in this.NameValues)
            {
                builder.AppendLine("Name=" + nameValue.Key + " Value=" + nameValue.Value);
            }
            return builder.ToString();
        }

        /// <summary>
        /// Because GetSerialization(XmlWriter, bool) is virtual, this call on a FENMEROUnit also
        /// writes its Units and Mulling. The result is always wrapped in a FENMEROUnit element.
        /// </summary>
        public virtual string GetSerialization()
        {
            StringBuilder strBuilder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());
            this.GetSerialization(writer, true);
            writer.Flush();
            writer.Close();

            return strBuilder.ToString();
        }

        /// <summary>
        /// With addParentNode false, the ID and NameValues are written straight into the element
        /// the caller has open. FENMEROUnit relies on this to add its own children to the same FENMEROUnit
        /// element.
        /// </summary>
        public virtual void GetSerialization(XmlWriter myXmlTextWriter, bool addParentNode)
        {
            CultureInfo oCI = CultureInfo.InvariantCulture;

            // Opening FENMEROUnit element
            if (addParentNode)
            {
                // The base type writes the same element name as FENMEROUnit, so base units and
                // full units share one XML shape and differ only in which children are present.
                myXmlTextWriter.WriteStartElement("FENMEROUnit");
            }

            #region Id
            // Opening ID element
            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteString(this.Id);
            myXmlTextWriter.WriteEndElement();
            #endregion // ID

            #region NameValues
            // Opening NameValues element
            if (this.NameValues.HasData())
            {
                // An empty dictionary writes no NameValues element. On load a missing element
                // leaves the dictionary empty, so the round trip still holds.
                myXmlTextWriter.WriteStartElement("NameValues");
                this.NameValues.GetSerialization(myXmlTextWriter);
                // Closing NameValues Element
                myXmlTextWriter.WriteEndElement();
            }
            #endregion

            // Closing FENMEROUnit Element
            if (addParentNode)
            {
                myXmlTextWriter.WriteEndElement();
            }
        }

        /// <summary>
        /// The root element is read as the unit element itself, with ID and NameValues directly
        /// beneath it, and its name is not checked.
        /// </summary>
        public virtual void LoadSerialization(String serialization)
        {
            XmlDocument XMLDoc = new XmlDocument();
            XMLDoc.LoadXml(serialization);
            this.LoadSerialization(XMLDoc.DocumentElement);
        }

        /// <summary>
        /// Reads ID and NameValues from the unit element's children. The same node is read again by
        /// FENMEROUnit for its sub-units and mulling.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            CultureInfo oCI = CultureInfo.InvariantCulture;

            // Children other than ID and NameValues fall through the switch without effect.
            for (int childLoop = 0; childLoop < node.ChildNodes.Count; childLoop++)
            {
                // Get next child
                XmlNode xmlNode = node.ChildNodes[childLoop];
                if (xmlNode.NodeType == XmlNodeType.Element)
                {
                    string innerValue = xmlNode.InnerText;
                    switch (xmlNode.Name)
                    {
                        case "ID":
                            // A second ID element overwrites the first, so the last one wins.
                            this.Id = innerValue;
                            break;
                        // Loading adds to the existing dictionary, so a name already present
                        // (compared case-insensitively) makes Dictionary.Add throw.
                        case "NameValues":
                            // As in FENMEROLineData, the first child must be the
                            // FENMERONameValueDictionary element.
                            this.NameValues.LoadSerialization(xmlNode.ChildNodes[0]);
                            break;
                    }
                }
            }
        }
        #endregion
    }

    /// <summary>
    /// Sub-units are held as FENMEROBaseUnit. When read back they therefore get only an ID and
    /// NameValues, and any Units or Mulling written beneath a sub-unit are not loaded.
    /// </summary>
    public class FENMEROUnit : FENMEROBaseUnit
    {
        #region Constructor
        public FENMEROUnit()
        {
            // Both collections are created here and have private setters, so they are never null
            // and callers add to them in place.
            this.Units = new FENMEROBaseUnits();
            this.MullLocations = new FENMEROMullLocations();
        }
        #endregion

        #region Properties
        public FENMEROMullLocations MullLocations { get; private set; }
        public FENMEROBaseUnits Units { get; private set; }
        #endregion

        #region Methods
        /// <summary>
        /// The base lines come first, then the mull location lines, then each sub-unit followed by
        /// an extra line break.
        /// </summary>
        public override string GetDisplay()
        {
            StringBuilder builder = new StringBuilder();
            builder.Append(base.GetDisplay());
            builder.Append(this.MullLocations.GetDisplay());

            foreach (FENMEROBaseUnit unit in this.Units)
            {
                builder.AppendLine(unit.GetDisplay());
            }
            return builder.ToString();
        }

        /// <summary>
        /// Writes one complete FENMEROUnit element, including Units and Mulling when they have
        /// data.
        /// </summary>
        public override string GetSerialization()
        {
            StringBuilder strBuilder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());
            this.GetSerialization(writer, true);
            writer.Flush();
            writer.Close();

            return strBuilder.ToString();
        }

        /// <summary>
        /// The base part is written with addParentNode false so that ID, NameValues, Units and
        /// Mulling all sit in one FENMEROUnit element, in that order.
        /// </summary>
        public override void GetSerialization(XmlWriter myXmlTextWriter, bool addParentNode)
        {
            CultureInfo oCI = CultureInfo.InvariantCulture;

            // Opening FENMEROUnit element
            if (addParentNode)
            {
                myXmlTextWriter.WriteStartElement("FENMEROUnit");
            }

            // With false, the base writes ID and NameValues into the element that is already open
            // instead of opening a second FENMEROUnit inside it. That open element is either the
            // one opened above or, when addParentNode is false here too, the caller's.
            base.GetSerialization(myXmlTextWriter, false);

            #region SubUnits
            // Units is written only when there are sub-units. Inside it FENMEROBaseUnits writes
            // its own element, giving the path Units/FENMEROBaseUnits/Collection/FENMEROUnit.
            if (this.Units.HasData())
            {
                // Opening SubUnits element
                myXmlTextWriter.WriteStartElement("Units");

                this.Units.GetSerialization(myXmlTextWriter);

                // Closing SubUnits Element
                myXmlTextWriter.WriteEndElement();
            }
            #endregion

            #region Mulling
            // Mulling is written only when there are mull locations, giving the path
            // Mulling/FENMEROMullLocations/Collection/FENMEROMullLocation.
            if (this.MullLocations.HasData())
            {
                // Opening Mulling element
                myXmlTextWriter.WriteStartElement("Mulling");

                this.MullLocations.GetSerialization(myXmlTextWriter);

                // Closing Mulling Element
                myXmlTextWriter.WriteEndElement();
            }
            #endregion // Mulling

            // Closing FENMEROUnit Element
            if (addParentNode)
            {
                myXmlTextWriter.WriteEndElement();
            }
        }

        /// <summary>
        /// The root element is read as the unit itself, and its ID, NameValues, Units and Mulling
        /// children are loaded.
        /// </summary>
        public override void LoadSerialization(String serialization)
        {
            XmlDocument XMLDoc = new XmlDocument();
            XMLDoc.LoadXml(serialization);
            this.LoadSerialization(XMLDoc.DocumentElement);
        }

        public override void LoadSerialization(XmlNode node)
        {
            // The base reads ID and NameValues, while the loop below handles only Mulling and
            // Units, so both passes are needed to load a whole unit.
            base.LoadSerialization(node);

            CultureInfo oCI = CultureInfo.InvariantCulture;

            for (int childLoop = 0; childLoop < node.ChildNodes.Count; childLoop++)
            {
                // Get next child
                XmlNode xmlNode = node.ChildNodes[childLoop];
                if (xmlNode.NodeType == XmlNodeType.Element)
                {
                    string innerValue = xmlNode.InnerText;
                    switch (xmlNode.Name)
                    {
                        case "Mulling":
                            // The Mulling element is the parent that
                            // FENMEROMullLocations.LoadSerialization expects; it searches that
                            // element for a FENMEROMullLocations child.
                            this.MullLocations.LoadSerialization(xmlNode);
                            break;
                        case "Units":
                            // The Units element is passed as is; FENMEROBaseUnits.LoadSerialization
                            // finds the FENMEROBaseUnits element inside it.
                            this.Units.LoadSerialization(xmlNode);
                            break;
                    }
                }
            }
        }
        #endregion // Methods
    }

    /// <summary>
    /// A unit's mulling locations, written under a FENMEROMullLocations element with an optional
    /// Collection child.
    /// </summary>
    public class FENMEROMullLocations : List<FENMEROMullLocation>
    {
        #region Methods
        public string GetSerialization()
        {
            StringBuilder strBuilder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());
            this.GetSerialization(writer);
            writer.Flush();
            writer.Close();

            return strBuilder.ToString();
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // Opening FENMEROMullLocations element
            myXmlTextWriter.WriteStartElement("FENMEROMullLocations");

            CultureInfo oCI = CultureInfo.InvariantCulture;

            #region Collection
            if (this.Count > 0)
            {
                // Opening Collection element
                myXmlTextWriter.WriteStartElement("Collection");

                foreach (FENMEROMullLocation obj in this)
                {
                    // Each location writes its own FENMEROMullLocation element.
                    obj.GetSerialization(myXmlTextWriter);
                }

                // Closing Collection element
                myXmlTextWriter.WriteEndElement();
            }
            #endregion

            // Closing FENMEROMullLocations Element
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// As with the unit lists, a root named FENMEROMullLocations makes the document node the
        /// parent. Any other root is searched for a FENMEROMullLocations child.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument XMLDoc = new XmlDocument();
            XMLDoc.LoadXml(serialization);
            this.LoadSerialization(XMLDoc.DocumentElement.Name == "FENMEROMullLocations" ? (XmlNode)XMLDoc : XMLDoc.DocumentElement);
        }

        /// <summary>
        /// The node given is the parent of FENMEROMullLocations, that is, the unit's Mulling element.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            CultureInfo oCI = CultureInfo.InvariantCulture;

            for (int childLoop = 0; childLoop < node.ChildNodes.Count; childLoop++)
            {
                // Get next child
                XmlNode xmlNode = node.ChildNodes[childLoop];
                if (xmlNode.NodeType == XmlNodeType.Element && xmlNode.Name == "FENMEROMullLocations")
                {
                    for (int innerLoop = 0; innerLoop < xmlNode.ChildNodes.Count; innerLoop++)
                    {
                        // Get next child
                        XmlNode innerXmlNode = xmlNode.ChildNodes[innerLoop];
                        if (innerXmlNode.NodeType == XmlNodeType.Element)
                        {
                            switch (innerXmlNode.Name)
                            {
                                default:
                                    #region Collection
                                    if (innerXmlNode.Name == "Collection")
                                    {
                                        // Get the collection
                                        for (int collectionLoop = 0; collectionLoop < innerXmlNode.ChildNodes.Count; collectionLoop++)
                                        {
                                            // Get next child
                                            XmlNode value = innerXmlNode.ChildNodes[collectionLoop];
                                            // Every child of Collection becomes a location, and
                                            // each location keeps only its TargetMullLocation and
                                            // TargetMullIDs children.
                                            FENMEROMullLocation obj = new FENMEROMullLocation();
                                            obj.LoadSerialization(value);
                                            this.Add(obj);
                                        }
                                    }
                                    #endregion // Collection
                                    break;
                            } // Switch
                        }
                    }
                }
            }
        }
        #endregion

        #region Helper Functions
        public bool HasData()
        {
            return (this.Count > 0);
        }

        /// <summary>
        /// Concatenates each location's text with no separator; locations without target IDs add
        /// nothing.
        /// </summary>
        public string GetDisplay()
        {
            StringBuilder builder = new StringBuilder();
            foreach (FENMEROMullLocation location in this)
            {
                builder.Append(location.GetDisplay());
            }
            return builder.ToString();
        }
        #endregion // Helper Functions
    }

    /// <summary>
    /// One mull entry: a list of target IDs plus a FENMEROMullingLocation value, which is stored in
    /// XML as its integer.
    /// </summary>
    public class FENMEROMullLocation
    {
        #region Constructor
        public FENMEROMullLocation()
        {
            // TargetMullIDs starts as an empty list that the loader appends to.
            this.TargetMullIDs = new List<string>();
        }
        #endregion

        #region Properties
        public List<string> TargetMullIDs { set; get; }
        public FENMEROMullingLocation TargetMullLocation { set; get; }
        #endregion

        #region Methods
        public string GetSerialization()
        {
            StringBuilder strBuilder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());
            this.GetSerialization(writer);
            writer.Flush();
            writer.Close();

            return strBuilder.ToString();
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            CultureInfo oCI = CultureInfo.InvariantCulture;

            // Opening FENMEROMullLocation element
            myXmlTextWriter.WriteStartElement("FENMEROMullLocation");

            #region TargetMullIDs
            // TargetMullIDs is left out when the list is empty. Null, empty and whitespace IDs are
            // skipped, so a list holding only blanks writes an empty TargetMullIDs element.
            // Example: "A1", " ", "B2" writes two TargetMullID elements.
            if (this.TargetMullIDs.Count > 0)
            {
                // Opening TargetMullIDs element
                myXmlTextWriter.WriteStartElement("TargetMullIDs");

                foreach (string id in this.TargetMullIDs)
                {
                    if (!string.IsNullOrWhiteSpace(id))
                    {
                        myXmlTextWriter.WriteStartElement("TargetMullID");
                        myXmlTextWriter.WriteString(id);
                        myXmlTextWriter.WriteEndElement();
                    }
                }

                // Closing TargetMullIDs Element
                myXmlTextWriter.WriteEndElement();
            }
            #endregion

            #region TargetMullLocation
            // Opening TargetMullLocation element
            myXmlTextWriter.WriteStartElement("TargetMullLocation");
            // TargetMullLocation is always written as the enum's integer value through
            // Convert.ToInt32, and LoadSerialization casts the parsed integer back.
            myXmlTextWriter.WriteString(Convert.ToInt32(this.TargetMullLocation).ToString());
            myXmlTextWriter.WriteEndElement();
            #endregion

            // Closing FENMEROMullLocation element
            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument XMLDoc = new XmlDocument();
            XMLDoc.LoadXml(serialization);
            // The root must be the FENMEROMullLocation element itself, since its children are read
            // directly.
            this.LoadSerialization(XMLDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            CultureInfo oCI = CultureInfo.InvariantCulture;

            for (int childLoop = 0; childLoop < node.ChildNodes.Count; childLoop++)
            {
                // Get next child
                XmlNode xmlNode = node.ChildNodes[childLoop];
                if (xmlNode.NodeType == XmlNodeType.Element)
                {
                    string innerValue = xmlNode.InnerText;

                    string xmlNodeName = xmlNode.Name;
                    switch (xmlNodeName)
                    {
                        case "TargetMullLocation":
                            // int.Parse throws on empty or non-numeric text, so this element must
                            // hold an integer. The cast does not check that the number is a
                            // defined member of the enum.
                            this.TargetMullLocation = (FENMEROMullingLocation)int.Parse(innerValue);
                            break;
                        case "TargetMullIDs":
                            // IDs are appended to the existing list. Each child is read by its
                            // text whatever its name, and blank ones are skipped, matching what
                            // GetSerialization writes.
                            foreach (XmlNode subNode in xmlNode.ChildNodes)
                            {
                                if (!string.IsNullOrWhiteSpace(subNode.InnerText))
                                {
                                    this.TargetMullIDs.Add(subNode.InnerText);
                                }
                            }
                            break;
                    }
                }
            }
        }
        #endregion // Methods

        /// <summary>
        /// Returns one line with the comma-separated IDs and the location's enum name, or an empty
        /// string when there are no target IDs, even if TargetMullLocation is set. Example: IDs A1
        /// and B2 give "TargetMullID=A1,B2 TargetMullLocation=" followed by the enum name.
        /// </summary>
        public string GetDisplay()
        {
            StringBuilder builder = new StringBuilder();
            if (this.TargetMullIDs.Count > 0)
            {
                builder.AppendLine(string.Format("TargetMullID={0} TargetMullLocation={1}", string.Join(",", this.TargetMullIDs), this.TargetMullLocation));
            }
            return builder.ToString();
        }
    }

    /// <summary>
    /// This class is used to store the name value pairs associated with the FENMEROLineData and FENMEROUnit.
    /// </summary>
    public class FENMERONameValueDictionary : Dictionary<string, string>
    {
        #region Constructors
        /// <summary>
        /// The three constructors without a comparer use OrdinalIgnoreCase, so "Color" and "COLOR"
        /// are one key. The other three use whatever comparer is passed.
        /// </summary>
        public FENMERONameValueDictionary() : base(StringComparer.OrdinalIgnoreCase) { }
        public FENMERONameValueDictionary(int capacity) : base(capacity, StringComparer.OrdinalIgnoreCase) { }
        public FENMERONameValueDictionary(IDictionary<string, string> collection) : base(collection, StringComparer.OrdinalIgnoreCase) { }
        public FENMERONameValueDictionary(IEqualityComparer<string> comparer) : base(comparer) { }
        public FENMERONameValueDictionary(int capacity, IEqualityComparer<string> comparer) : base(capacity, comparer) { }
        public FENMERONameValueDictionary(IDictionary<string, string> collection, IEqualityComparer<string> comparer) : base(collection, comparer) { }
        #endregion

        #region Methods
        public bool HasData()
        {
            return (this.Count > 0);
        }

        public string GetSerialization()
        {
            StringBuilder strBuilder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(strBuilder, XmlSettingHelper.GetSettings());
            this.GetSerialization(writer);
            writer.Flush();
            writer.Close();

            return strBuilder.ToString();
        }

        /// <summary>
        /// Pairs are written in dictionary enumeration order. An empty dictionary still writes an
        /// empty FENMERONameValueDictionary element, but the callers here check HasData first and
        /// skip it.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // Opening FENMERONameValueDictionary element
            myXmlTextWriter.WriteStartElement("FENMERONameValueDictionary");

            CultureInfo oCI = CultureInfo.InvariantCulture;

            foreach (KeyValuePair<string, string> nameValue in this)
            {
                // Opening NameValue element
                myXmlTextWriter.WriteStartElement("NameValue");

                #region Name
                // Opening Name element
                myXmlTextWriter.WriteStartElement("Name");
                myXmlTextWriter.WriteString(nameValue.Key);
                // Closing Name Element
                myXmlTextWriter.WriteEndElement();
                #endregion // Name

                #region Value
                // Opening Value element
                myXmlTextWriter.WriteStartElement("Value");
                myXmlTextWriter.WriteString(nameValue.Value);
                // Closing Value Element
                myXmlTextWriter.WriteEndElement();
                #endregion // Value

                // Closing NameValue Element
                myXmlTextWriter.WriteEndElement();
            }

            // Closing FENMERONameValueDictionary Element
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// The root must be the FENMERONameValueDictionary element itself, because its NameValue
        /// children are read directly.
        /// </summary>
        public void LoadSerialization(String serialization)
        {
            XmlDocument XMLDoc = new XmlDocument();
            XMLDoc.LoadXml(serialization);
            this.LoadSerialization(XMLDoc.DocumentElement);
        }

        /// <summary>
        /// The node given is the FENMERONameValueDictionary element. Its NameValue children are read
        /// directly.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            CultureInfo oCI = CultureInfo.InvariantCulture;

            for (int childLoop = 0; childLoop < node.ChildNodes.Count; childLoop++)
            {
                // Get next child
                XmlNode xmlNode = node.ChildNodes[childLoop];
                if (xmlNode.NodeType == XmlNodeType.Element)
                {
                    string innerValue = xmlNode.InnerText;
                    switch (xmlNode.Name)
                    {
                        case "NameValue":
                            #region NameValue
                            {
                                // Both start empty. A NameValue without a Value child therefore
                                // gets an empty value, and one without a Name child is dropped.
                                string xmlName = string.Empty;
                                string xmlValue = string.Empty;
                                for (int innerLoop = 0; innerLoop < xmlNode.ChildNodes.Count; innerLoop++)
                                {
                                    // Get next child
                                    XmlNode childNode = xmlNode.ChildNodes[innerLoop];
                                    if (childNode.NodeType == XmlNodeType.Element)
                                    {
                                        string childNodeText = childNode.InnerText;
                                        switch (childNode.Name)
                                        {
                                            case "Name":
                                                xmlName = childNodeText;
                                                break;
                                            case "Value":
                                                xmlValue = childNodeText;
                                                break;
                                        }
                                    }
                                }
                                // Pairs with an empty name are skipped. Add throws
                                // ArgumentException when the name already exists under the
                                // dictionary's comparer, whether it came from an earlier pair in
                                // the same element or from an earlier load.
                                if (!string.IsNullOrEmpty(xmlName))
                                {
                                    this.Add(xmlName, xmlValue);
                                }
                            }
                            #endregion NameValue
                            break;
                    }
                }
            }
        }
        #endregion Methods
    }
}
