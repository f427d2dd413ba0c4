/*
 * Holds a pairing of a Guid key and an integer key with deleted and display flags, and converts it
 * to and from XML; GuidIntList is a typed ArrayList of these pairs. The list serializer can write
 * its items inside its own GuidIntList element or straight into an element the caller has already
 * opened. Loading parses with XmlDocument and builds one GuidInt per element child.
 */
using System;
using System.Collections;
using System.Xml;
using System.Text;
namespace ZALDETIA.CommonLibrary.NameValue
{
    /// <summary>
    /// This is obsolete - please use NameGuidValue instead!
    /// </summary>
    public class GuidInt
    {
        private Guid m_gID;
        private int m_iID;
        private bool m_bDeleted;
        public Guid GuidKey
        {
            get
            {
                return m_gID;
            }
            set
            {
                m_gID = value;
            }
        }
        public int IntKey
        {
            get
            {
                return m_iID;
            }
            set
            {
                m_iID = value;
            }
        }
        public bool Deleted
        {
            get
            {
                return m_bDeleted;
            }
            set
            {
                m_bDeleted = value;
            }
        }
        /// <summary>
        /// Display starts true, the same value the loader uses when the DisplayTaxCode element is
        /// absent.
        /// </summary>
        private bool m_bDisplay = true;
        public bool Display
        {
            get
            {
                return m_bDisplay;
            }
            set
            {
                m_bDisplay = value;
            }
        }
        public string GetSerialization()
        {
            var sbXML = new StringBuilder();
            using (var myXmlTextWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();
                return sbXML.ToString();
            }
        }
        /// <summary>
        /// Writes guid and int as element text. Deleted is written only when true, while
        /// DisplayTaxCode is always written, as "True" or "False".
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("guidint");

            myXmlTextWriter.WriteStartElement("guid");
            myXmlTextWriter.WriteString(this.GuidKey.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("int");
            myXmlTextWriter.WriteString(this.IntKey.ToString());
            myXmlTextWriter.WriteEndElement();

            // When Deleted is false the del element is omitted, and the loader reads a missing del
            // as false.
            if (this.Deleted == true) {
                myXmlTextWriter.WriteStartElement("del");
                myXmlTextWriter.WriteString("1");
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteStartElement("DisplayTaxCode");
            myXmlTextWriter.WriteString(Display.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            var xDoc = new XmlDocument();
            xDoc.LoadXml(serialization);
            this.LoadSerialization(xDoc.DocumentElement);
        }
        /// <summary>
        /// Virtual, so derived types can read extra elements. guid and int are required: if either
        /// element is missing, the read throws NullReferenceException, and bad text throws
        /// FormatException.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            var elementNode = node.SelectSingleNode("guid");
            this.GuidKey = new Guid(elementNode.InnerText);

            elementNode = node.SelectSingleNode("int");
            this.IntKey = int.Parse(elementNode.InnerText);

            elementNode = node.SelectSingleNode("del");
            if (elementNode != null) {
                // Only the text "1" counts as deleted; "0" or any other number gives false, and
                // non-numeric text throws.
                this.Deleted = int.Parse(elementNode.InnerText) == 1;
            } else {
                this.Deleted = false;
            }

            elementNode = node.SelectSingleNode("DisplayTaxCode");
            if (elementNode != null) {
                // bool.Parse ignores case, so the "True" or "False" written above reads back, and
                // so would "true".
                this.Display = bool.Parse(elementNode.InnerText);
            } else {
                this.Display = true;
            }
        }
    }
    /// <summary>
    /// This is obsolete - use NameGuidValue Inststead.
    /// </summary>
    public class GuidIntList : ArrayList
    {
        public new GuidInt this[int indexin]
        {
            get
            {
                return (GuidInt)base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }
        public string GetSerialization()
        {
            var sbXML = new StringBuilder();
            using (var myXmlTextWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter, true);
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();
                return (sbXML.ToString());
            }
        }

        /// <summary>
        /// With writeListElement false, the guidint elements go straight into whatever element the
        /// caller has open, so the caller must supply the wrapper.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter, bool writeListElement)
        {
            if (writeListElement) {
                myXmlTextWriter.WriteStartElement("GuidIntList");
            }
            foreach (GuidInt item in this) {
                item.GetSerialization(myXmlTextWriter);
            }
            if (writeListElement) {
                myXmlTextWriter.WriteEndElement();
            }
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            XmlNode myNode = xDoc.DocumentElement;
            this.LoadSerialization(myNode);
        }

        /// <summary>
        /// Only element children are loaded, so whitespace and comment nodes between items are
        /// skipped. New items are appended after any already in the list.
        /// </summary>
        public void LoadSerialization(XmlNode listNode)
        {
            foreach (XmlNode node in listNode.ChildNodes) {
                if (node.NodeType == XmlNodeType.Element) {
                    GuidInt gi = new GuidInt();
                    gi.LoadSerialization(node);
                    this.Add(gi);
                }
            }
        }
    }
}
