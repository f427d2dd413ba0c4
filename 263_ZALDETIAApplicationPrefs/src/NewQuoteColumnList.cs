/*
 * Describes columns for a new quote, each with a display name, a database name and a length, and
 * stores an ordered list of them as XML. NewQuoteColumn writes each of its three values as the
 * Value attribute of its own child element and reads them back by element name. NewQuoteColumnList
 * concatenates those fragments under a NewQuoteColumns root. On load, it builds one column for
 * each child node of the root and appends it.
 */
using System.IO;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.ApplicationPrefs
{
    public class NewQuoteColumn
    {
        #region fields
        private string sDisplayName;
        private string sDBName;
        private int iLength;
        #endregion

        #region properties
        public string DisplayName
        {
            get
            {
                return sDisplayName;
            }
            set
            {
                sDisplayName = value;
            }
        }
        public string DBName
        {
            get
            {
                return sDBName;
            }
            set
            {
                sDBName = value;
            }
        }
        public int Length
        {
            get
            {
                return iLength;
            }
            set
            {
                iLength = value;
            }
        }
        #endregion

        public string GetSerialization()
        {
            System.IO.StringWriter oWriter = new System.IO.StringWriter();
            System.Xml.XmlWriter oXmlWriter = System.Xml.XmlWriter.Create(oWriter, XmlSettingHelper.GetSettings());

            oXmlWriter.WriteStartElement("newquotecolumn");

            oXmlWriter.WriteStartElement("displayname");
            oXmlWriter.WriteAttributeString("Value", this.DisplayName);
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("dbname");
            oXmlWriter.WriteAttributeString("Value", this.DBName);
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("length");
            oXmlWriter.WriteAttributeString("Value", this.Length.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteEndElement();
            oXmlWriter.Flush();
            oXmlWriter.Close();
            return oWriter.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Takes each child element's first attribute as its value regardless of the attribute's
        /// name. Unknown element names are ignored, and a length that is not an integer makes
        /// int.Parse throw.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            foreach (XmlNode oChildNode in node.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    string sNodeValue = oChildNode.Attributes[0].Value;
                    switch (oChildNode.Name)
                    {
                        case "displayname": this.DisplayName = sNodeValue; break;
                        case "dbname": this.DBName = sNodeValue; break;
                        case "length": this.Length = int.Parse(sNodeValue); break;
                    }
                }
            }
        }
    }

    public class NewQuoteColumnList : ZALDETIAArrayList
    {
        private const int SerializationVersion = 1;

        /// <summary>
        /// Hides the base indexer to return typed items; the cast throws InvalidCastException when
        /// the item stored at that index is not a NewQuoteColumn.
        /// </summary>
        public new NewQuoteColumn this[int indexin]
        {
            get
            {
                return (NewQuoteColumn)base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }

        #region serialization
        public string GetSerialization()
        {
            StringWriter oWriter = new StringWriter();
            // The using block disposes the writer, which flushes it into the StringWriter before
            // its text is read below.
            using (XmlWriter oXmlWriter = XmlWriter.Create(oWriter, XmlSettingHelper.GetSettings()))
            {
                oXmlWriter.WriteStartElement("NewQuoteColumns");

                foreach (NewQuoteColumn quoteColumn in this)
                {
                    // Column fragments go in through WriteRaw, unescaped and in list order.
                    oXmlWriter.WriteRaw(quoteColumn.GetSerialization());
                }

                oXmlWriter.WriteEndElement();
                oXmlWriter.Flush();
            }
            return oWriter.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.LoadXml(sXML);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Appends without clearing, so loading the same XML twice duplicates the columns. Every
        /// child node of the root, whatever its name, is read as one column in document order.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            foreach (XmlNode oChildNode in rootNode.ChildNodes)
            {
                    NewQuoteColumn quoteColumn = new NewQuoteColumn();
                    quoteColumn.LoadSerialization(oChildNode);
                    this.Add(quoteColumn);
            }
        }
        #endregion
    }
}
