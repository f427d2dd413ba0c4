/*
 * Turns groups of PK tests into XML and back, in two shapes. PKTestGroupList writes a
 * PKTestGroupList root and lets each group write its own element. PKTestGroupExportList and
 * PKTestGroupExport also carry each group's PKTests: the export group writes its fields as child
 * elements by hand and reads them back with some parts required and others optional. The export
 * list can also save and load whole files through XmlSerializer, which uses a separate format from
 * the hand-written strings, and both lists' LoadSerialization append to what the list already
 * holds.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;
using System.IO;
using System.Text;


namespace ZALDETIA.CommonLibrary
{
    #region PKTestGroupList
    public class PKTestGroupList : WELLERIABinarySerializationList<PKTestGroup>
    {
        /// <summary>
        /// Version number handed to the binary serialization base through BinarySerializeVersion.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public PKTestGroupList()
        { }

        public PKTestGroupList(int capacity)
            :base(capacity)
	    {}

        public PKTestGroupList(IEnumerable<PKTestGroup> collection)
            :base(collection)
        {}

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        /// <summary>
        /// Tells the binary base which element type to create; the export list inherits this, so it
        /// also reports PKTestGroup rather than PKTestGroupExport.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(PKTestGroup); }
        }

        #region Serialization
        /// <summary>
        /// Each group writes itself into the shared writer, and the writer is flushed and closed
        /// before the builder is read so that the closing tag is not still buffered.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter w = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            w.WriteStartElement("PKTestGroupList");
            foreach( PKTestGroup group in this )
            {
                group.WriteSerialization( w );
            }
            w.WriteEndElement();
            w.Flush();
            w.Close();
            return sb.ToString();
        }
        /// <summary>
        /// Reads every child of the root element as one group, whatever its name; the list is not
        /// cleared first, so loading twice doubles the entries.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument document = new XmlDocument();
            document.LoadXml(sXML);
            foreach( XmlNode node in document.DocumentElement.ChildNodes)
            {
                PKTestGroup group = new PKTestGroup();
                group.LoadSerialization( node );
                this.Add(group);
            }
        }
        #endregion
    }
    #endregion

    #region PKTestGroupExportList
    /// <summary>
    /// XmlInclude lets XmlSerializer in ToXML and FromXML write and read items of the derived
    /// PKTestGroupExport type inside this list.
    /// </summary>
    [System.Xml.Serialization.XmlInclude(typeof(PKTestGroupExport))]
    public class PKTestGroupExportList : PKTestGroupList
    {
        #region Serialize Methods
        public PKTestGroupExportList() : base()
        { }

        public PKTestGroupExportList(int capacity)
            : base(capacity)
        { }

        public PKTestGroupExportList(IEnumerable<PKTestGroup> collection)
            : base(collection)
        { }

        /// <summary>
        /// Hides rather than overrides the base method, so a call through a PKTestGroupList
        /// reference runs the base version. Every item must be a PKTestGroupExport because the
        /// foreach casts each element, and each item's own string is copied in with WriteRaw.
        /// </summary>
        public new string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter w = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            w.WriteStartElement("PKTestGroupExportList");
            foreach (PKTestGroupExport ptExort in this)
            {
                w.WriteRaw(ptExort.GetSerialization());
            }
            w.WriteEndElement();
            w.Flush();
            w.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Also hides the base method; it builds PKTestGroupExport objects, which carry PKTests,
        /// and appends them to the current contents.
        /// </summary>
        public new void LoadSerialization(string sXML)
        {
            XmlDocument document = new XmlDocument();
            document.LoadXml(sXML);

            foreach( XmlNode node in document.DocumentElement.ChildNodes)
            {
                PKTestGroupExport pe = new PKTestGroupExport();
                pe.LoadSerialization( node );
                this.Add((PKTestGroup)pe);
            }
        }

        /// <summary>
        /// Saves the whole list with XmlSerializer and replaces any existing file; this XML is not
        /// the GetSerialization format, so read it back with FromXML.
        /// </summary>
        public void ToXML(string FileName)
        {
            using( FileStream fsOut = new FileStream( FileName, FileMode.Create, FileAccess.ReadWrite ) )
            {
                XmlSerializer s = new XmlSerializer(this.GetType());
                s.Serialize(fsOut, this );
            }
        }

        /// <summary>
        /// Reads a file written by ToXML; the using block closes the stream even when deserializing
        /// throws.
        /// </summary>
        public static PKTestGroupExportList FromXML(string FileName)
        {
            PKTestGroupExportList impList = null;
            XmlSerializer s2 = new XmlSerializer(typeof(PKTestGroupExportList));
            using( FileStream fStream = new FileStream( FileName, FileMode.Open, FileAccess.Read) )
            {
                impList = (PKTestGroupExportList)s2.Deserialize( fStream );
            }
            return impList;
        }

        #endregion
    }
    #endregion

    #region PKTestGroupExport
    public class PKTestGroupExport : PKTestGroup
    {
        private PKTestList m_alPKTests;

        #region Constructors
        /// <summary>
        /// Copies the seven group properties from pg, but PKTests starts as an empty list rather
        /// than being taken from pg.
        /// </summary>
        public PKTestGroupExport(PKTestGroup pg)
            : base()
        {
            m_alPKTests = new PKTestList();
            ConfiguratorType = pg.ConfiguratorType;
            Name = pg.Name;
            PKTestGroupID = pg.PKTestGroupID;
            Manufacturer = pg.Manufacturer;
            BusinessSegmentID = pg.BusinessSegmentID;
            MarketSegmentID = pg.MarketSegmentID;
            ClientID = pg.ClientID;
        }

        public PKTestGroupExport()
            : base()
        {
            m_alPKTests = new PKTestList();
        }
        #endregion

        #region Properties
        public PKTestList PKTests
        {
            get { return m_alPKTests; }
            set { m_alPKTests = value; }
        }
        #endregion

        #region Serialization

        /// <summary>
        /// The element names written here are the ones LoadSerialization looks up. ConfiguratorType
        /// is written as its integer value so the reader can int.Parse it; an enum member whose
        /// value is 3 is written as 3.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("PKTestGroup");
            writer.WriteStartElement("ConfiguratorType", null);
            writer.WriteString(Convert.ToInt32(ConfiguratorType).ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("Name", null);
            writer.WriteString(this.Name);
            writer.WriteEndElement();
            writer.WriteStartElement("PKTestGroupID", null);
            writer.WriteString(this.PKTestGroupID.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("ClientID", null);
            writer.WriteString(this.ClientID.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("Manufacturer");
            writer.WriteString(this.Manufacturer.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("BusinessSegmentID");
            writer.WriteString(this.BusinessSegmentID.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("MarketSegmentID");
            writer.WriteString(MarketSegmentID);
            writer.WriteEndElement();
            writer.WriteStartElement("PKTests", null);
            // The test list's string goes in unescaped, so the PKTests element holds that XML as
            // child markup, which LoadSerialization reads back through InnerXml.
            writer.WriteRaw(this.PKTests.GetSerialization());
            writer.WriteEndElement();

            writer.WriteEndElement();

            writer.Flush();
            writer.Close();
            
            return sb.ToString();

        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// ConfiguratorType, Name, PKTestGroupID and PKTests are required, because SelectSingleNode
        /// returns null for a missing element and the InnerText call then throws. ClientID,
        /// Manufacturer, BusinessSegmentID and MarketSegmentID are optional and keep their current
        /// values when absent.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            this.ConfiguratorType = (ConfiguratorTypes)(int.Parse(node.SelectSingleNode("ConfiguratorType").InnerText));
            this.Name = node.SelectSingleNode("Name").InnerText;
            this.PKTestGroupID = int.Parse(node.SelectSingleNode("PKTestGroupID").InnerText);
            this.PKTests.LoadSerialization(node.SelectSingleNode("PKTests").InnerXml);
            XmlNode cNode = node.SelectSingleNode("ClientID");
            if (cNode != null)
            {
                ClientID = new Guid(cNode.InnerText);
            }
            cNode = node.SelectSingleNode("Manufacturer");
            if (cNode != null)
            {
                // Manufacturer text that Convert.ToBoolean rejects is swallowed and the previous
                // value stays; the True or False text written by GetSerialization is accepted.
                try
                {
                    Manufacturer = Convert.ToBoolean(cNode.InnerText);
                }
                catch
                { }
            }
            cNode = node.SelectSingleNode("BusinessSegmentID");
            if (cNode != null)
            {
                BusinessSegmentID = int.Parse(cNode.InnerText);
            }
            cNode = node.SelectSingleNode("MarketSegmentID");
            if (cNode != null)
            {
                MarketSegmentID = cNode.InnerText;
            }

        }
        #endregion
    }
  
    #endregion
}
