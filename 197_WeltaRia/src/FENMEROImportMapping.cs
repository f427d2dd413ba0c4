/*
 * Reads and writes an import mapping as XML. A FENMEROImportMapping holds a list of conditions,
 * each condition has a Name and a list of matches, and each level writes its own element and
 * passes the same XmlWriter down to the level below. Loading walks the parsed tree the same way:
 * root element, then Conditions, then each Condition, then Matches, with each FENMEROImportMatch
 * reading its own node. Loading adds to whatever the objects already hold and clears nothing
 * first.
 */
using System;
using System.Xml;
using System.Collections.Generic;
using System.Text;

namespace WeltaRia
{
    public class FENMEROImportMapping
    {
        public FENMEROImportMapping()
        {
            // Conditions starts as an empty list, so a new mapping serializes to an empty
            // Conditions element and loading can add to it directly.
            this.Conditions = new FENMEROImportConditions();
        }

        public FENMEROImportConditions Conditions{ get; set; }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            // The writer uses the shared settings and writes into the StringBuilder, which holds
            // the finished text only after the Flush and Close below.
            System.Xml.XmlWriter myXmlTextWriter = System.Xml.XmlWriter.Create(sb, CommonLibrary.XmlSettingHelper.GetSettings());
            this.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return sb.ToString();
        }

        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("FENMEROImportMapping");

            // Conditions must not be null here; the constructor sets it, but the public setter can
            // replace it.
            this.Conditions.GetSerialization("Conditions", myXmlTextWriter);

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            // Only element children named Conditions are read, and text and comment nodes are
            // skipped. Several Conditions elements would all add to the same list.
            foreach (XmlNode n in node.ChildNodes)
            {
                if (n.NodeType == XmlNodeType.Element)
                {
                    if (n.Name == "Conditions")
                    {
                        this.Conditions.LoadSerialization(n);
                    }
                }
            }
        }
    }

    /// <summary>
    /// A list of conditions that writes itself under an element name chosen by the caller and fills
    /// itself from that element's children.
    /// </summary>
    public class FENMEROImportConditions : List<FENMEROImportCondition>
    {
        public void GetSerialization(string elementName, System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement(elementName);

            foreach (FENMEROImportCondition o in this)
            {
                o.GetSerialization(myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            // Every child node becomes a new condition, with no check of its type or name, and
            // each one is appended after any conditions already in the list.
            foreach (XmlNode n in node)
            {
                FENMEROImportCondition o = new FENMEROImportCondition();
                o.LoadSerialization(n);
                this.Add(o);
            }
        }
    }

    public class FENMEROImportCondition
    {
        public FENMEROImportCondition()
        {
            this.Matches = new FENMEROImportMatches();
        }

        public String Name { get; set; }

        public FENMEROImportMatches Matches { get; set; }

        public override string ToString()
        {
            return this.Name;
        }

        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("Condition");
            // Name is written as an attribute of the Condition element, and LoadSerialization
            // reads it back from there.
            myXmlTextWriter.WriteAttributeString("Name", this.Name);

            this.Matches.GetSerialization("Matches", myXmlTextWriter);

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            // When the Name attribute is absent, the current Name is kept, which is null for a
            // newly built condition.
            if (node.Attributes["Name"] != null)
                this.Name = node.Attributes["Name"].Value;

            foreach (XmlNode n in node.ChildNodes)
            {
                if (n.NodeType == XmlNodeType.Element)
                {
                    if (n.Name == "Matches")
                    {
                        // Matches read from the element are appended to any matches the condition
                        // already has.
                        this.Matches.LoadSerialization(n);
                    }
                }
            }
        }
    }

    public class FENMEROImportMatches : List<FENMEROImportMatch>
    {
        public void GetSerialization(string elementName, System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement(elementName);

            foreach (FENMEROImportMatch o in this)
            {
                o.GetSerialization(myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            // As with conditions, every child node becomes a new FENMEROImportMatch and is
            // appended; nothing is cleared first.
            foreach (XmlNode n in node)
            {
                FENMEROImportMatch o = new FENMEROImportMatch();
                o.LoadSerialization(n);
                this.Add(o);
            }
        }
    }
}
