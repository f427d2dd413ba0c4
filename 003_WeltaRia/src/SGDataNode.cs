/*
 * Holds a named node with a data string, a list of string entries and an image, and derives
 * DataExist from whether Data is non-empty. It writes three XML forms: SG (name, DataExist, data),
 * Entries (name, DataExist, entries) and a full form with all of them. Each matches a loader that
 * returns "" on success, or logs the exception and returns its text. The image is not part of any
 * XML form.
 */
using System;
using System.Text;
using System.Drawing;
using System.Collections;
using DorroTo.RenderControl.Primes;
using System.Xml;
using WeltaRia;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class SGDataNode
    {
        /// <summary>
        /// Normally true exactly when Data is non-empty. LoadEntriesSerialization can set it from
        /// XML without touching Data, so the two can then disagree.
        /// </summary>
        private Boolean bDataExist;
        private String sName;

        private String sData;

        /// <summary>
        /// Entries must hold strings: the serializers iterate with foreach (String ...), which
        /// throws InvalidCastException on any other item.
        /// </summary>
        private ArrayList alEntries;

        private Image oImg;

        public SGDataNode()
            : this("", "")
        {
        }
        /// <summary>
        /// Data must not be null, because the Data setter reads its Length. The parameterless
        /// constructor passes "" so a new node has DataExist false.
        /// </summary>
        public SGDataNode(String Name, String Data)
        {
            sName = Name;
            sData = Data;
            alEntries = new ArrayList();
            this.Data = Data;
        }

        public Boolean DataExist
        {
            get { return bDataExist; }
        }
        public String Name
        {
            get { return sName; }
            set { sName = value; }
        }

        public String Data
        {
            get { return sData; }
            set
            {
                sData = value;
                if (sData.Length > 0)
                    bDataExist = true;
                else
                    bDataExist = false;
            }
        }
        public ArrayList Entries
        {
            get { return alEntries; }
        }
        
        public Image Picture
        {
            get { return oImg; }
            set { oImg = value; }
        }

        /// <summary>
        /// Writes Name, DataExist and Data as Value attributes; DataExist is written as "True" or
        /// "False" by Boolean.ToString.
        /// </summary>
        public String GetSGSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter x = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            x.WriteStartElement("SGDataNode");
            x.WriteStartElement("Name");
            x.WriteAttributeString("Value", Name);
            x.WriteEndElement();
            x.WriteStartElement("DataExist");
            x.WriteAttributeString("Value", DataExist.ToString());
            x.WriteEndElement();
            x.WriteStartElement("Data");
            x.WriteAttributeString("Value", Data);
            x.WriteEndElement();
            x.WriteEndElement();
            x.Flush();
            x.Close();

            return sb.ToString();
        }
        /// <summary>
        /// Writes one Entry element per entry in list order; Data itself is left out.
        /// </summary>
        public String GetEntriesSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter x = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            x.WriteStartElement("SGDataNode");
            x.WriteStartElement("Name");
            x.WriteAttributeString("Value", Name);
            x.WriteEndElement();
            x.WriteStartElement("DataExist");
            x.WriteAttributeString("Value", DataExist.ToString());
            x.WriteEndElement();
            x.WriteStartElement("Entries");
            foreach (String sE in Entries)
            {
                x.WriteStartElement("Entry");
                x.WriteAttributeString("Value", sE);
                x.WriteEndElement();
            }

            x.WriteEndElement();
            x.WriteEndElement();
            x.Flush();
            x.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Full form with Name, Data, DataExist and Entries. The loaders look elements up by name,
        /// so this order is not relied on when reading.
        /// </summary>
        public String GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter x = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            x.WriteStartElement("SGDataNode");
            x.WriteStartElement("Name");
            x.WriteAttributeString("Value", Name);
            x.WriteEndElement();
            x.WriteStartElement("Data");
            x.WriteAttributeString("Value", Data);
            x.WriteEndElement();
            x.WriteStartElement("DataExist");
            x.WriteAttributeString("Value", DataExist.ToString());
            x.WriteEndElement();    
            x.WriteStartElement("Entries");
            foreach (String sE in Entries)
            {
                x.WriteStartElement("Entry");
                x.WriteAttributeString("Value", sE);
                x.WriteEndElement();
            }
            
            x.WriteEndElement();
            x.WriteEndElement();
            x.Flush();
            x.Close();

            return sb.ToString();
        }
        /// <summary>
        /// Reads Name, Data and Entries; the DataExist element is ignored and recomputed from Data.
        /// Entries are appended without clearing, so loading twice duplicates them. A missing
        /// Entries element throws NullReferenceException after Name and Data are already assigned,
        /// which is caught and returned as text.
        /// </summary>
        public String LoadSerialization(String sXML)
        {
            try
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(sXML);

                XmlElement root = doc.DocumentElement;
                XmlNode node;

                node = root.SelectSingleNode("Name");
                Name = MyUtility.GetAttrValue(node, 0);
                node = root.SelectSingleNode("Data");
                Data = MyUtility.GetAttrValue(node, 0);
                if (sData.Length > 0)
                    bDataExist = true;
                else            
                    bDataExist = false;
                node = root.SelectSingleNode("Entries");
                foreach (XmlNode xNode in node.ChildNodes)
                {
                    String o = MyUtility.GetAttrValue(xNode, 0);
                    Entries.Add(o);
                }
            }
            catch (Exception x)
            {
                SGFunctions.Log(x.ToString());
                return x.ToString();
            }
            return "";
        }
        /// <summary>
        /// Reads only Name and Data; Entries is left untouched.
        /// </summary>
        public String LoadSGSerialization(String sXML)
        {
            try
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(sXML);

                XmlElement root = doc.DocumentElement;
                XmlNode node;

                node = root.SelectSingleNode("Name");
                Name = MyUtility.GetAttrValue(node, 0);
                node = root.SelectSingleNode("Data");
                Data = MyUtility.GetAttrValue(node, 0);
                if (sData.Length > 0)
                    bDataExist = true;
                else
                    bDataExist = false;


            }
            catch (Exception x)
            {
                SGFunctions.Log(x.ToString());
                return x.ToString();
            }
            return "";
        }
        /// <summary>
        /// Data is not read and keeps its prior value. DataExist is taken from the XML when present
        /// and otherwise left unchanged. Boolean.Parse accepts "True" or "False" in any case; any
        /// other text throws FormatException, which is caught and returned.
        /// </summary>
        public String LoadEntriesSerialization(String sXML)
        {
            try
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(sXML);

                XmlElement root = doc.DocumentElement;
                XmlNode node;

                node = root.SelectSingleNode("Name");
                Name = MyUtility.GetAttrValue(node, 0);

                node = root.SelectSingleNode("DataExist");
                if (node != null)
                {
                    this.bDataExist = Boolean.Parse(MyUtility.GetAttrValue(node, 0));
                }
                node = root.SelectSingleNode("Entries");
                foreach (XmlNode xNode in node.ChildNodes)
                {
                    String o = MyUtility.GetAttrValue(xNode, 0);
                    Entries.Add(o);
                }
            }
            catch (Exception x)
            {
                SGFunctions.Log(x.ToString());
                return x.ToString();
            }
            return "";
        }
    }
}
