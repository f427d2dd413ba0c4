/*
 * Sorts and serializes a tree of history details: each HistoryEntryDetailHeader holds a header
 * text, a list of HistoryEntryDetail items and a list of child headers, so headers can nest. The
 * two comparers order details by Name and headers by Header, and Sort applies them to one header's
 * two lists. GetSerialization writes the header and both lists as XML, embedding each list's own
 * XML raw, and LoadSerialization reads the same element names back. The binary pair writes a
 * version number, the header text, then the header list before the detail list, and the reader
 * must consume them in that same order.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Text;
using System.Data.SqlClient;
using System.IO;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    #region Comparison Objects

    /// <summary>
    /// Defines the comparison object to sort HistoryEntryDetails by name.
    /// </summary>
    public class HistoryEntryDetailComparer : System.Collections.Generic.IComparer<HistoryEntryDetail>
    {
        /// <summary>
        /// Orders details by Name with String.Compare, which is culture-sensitive and places a null
        /// name before any non-null one; a null detail itself is dereferenced and throws
        /// NullReferenceException.
        /// </summary>
        public int Compare(HistoryEntryDetail x, HistoryEntryDetail y)
        {
            return String.Compare(x.Name, y.Name);
        }
    }

    /// <summary>
    /// Defines the comparison object to sort HistoryEntryDetailHeaders by name
    /// </summary>
    public class HistoryEntryDetailHeaderComparer : System.Collections.Generic.IComparer<HistoryEntryDetailHeader>
    {
        /// <summary>
        /// Orders headers by their Header text with the same culture-sensitive String.Compare, so a
        /// null header text sorts first.
        /// </summary>
        public int Compare(HistoryEntryDetailHeader x, HistoryEntryDetailHeader y)
        {
            return String.Compare(x.Header, y.Header);
        }
    }

    #endregion

    public class HistoryEntryDetailHeader : WELLERIABinarySerialization
    {
        #region Private Properties
        /// <summary>
        /// Two separate version numbers: SerializationVersion goes into the Version attribute of
        /// the XML root, while m_iBinarySerializeVersion starts the binary stream and is checked
        /// when it is loaded.
        /// </summary>
        private const int SerializationVersion = 1;
        private const int m_iBinarySerializeVersion = 1;
        /// <summary>
        /// the header for this HistoryEntryDetailHeader
        /// </summary>
        protected string sHeader;
        /// <summary>
        /// The list of HistoryEntryDetails
        /// </summary>
        protected HistoryEntryDetailList alHistoryEntryDetailList;
        /// <summary>
        /// The sublist of headers
        /// </summary>
        protected HistoryEntryDetailHeaderList alHistoryEntryDetailHeaderList;

        #endregion
        #region Constructor

        /// <summary>
        /// Default constructor
        /// </summary>
        public HistoryEntryDetailHeader()
        {
            // Both lists exist from construction, so AddHistoryEntryDetail, Sort, the serializers
            // and the loaders can use them without null checks; the loaders fill these same
            // instances rather than replacing them.
            this.alHistoryEntryDetailHeaderList = new HistoryEntryDetailHeaderList();
            this.alHistoryEntryDetailList = new HistoryEntryDetailList();
        }
        #endregion
        #region Public Property Methods

        /// <summary>
        /// Public accessor for the Header property
        /// </summary>
        public string Header
        {
            get { return sHeader; }
            set { sHeader = value; }
        }

        /// <summary>
        /// Public accessor for HistoryEntryDetailList property
        /// </summary>
        public HistoryEntryDetailList HistoryEntryDetailList
        {
            get { return alHistoryEntryDetailList; }
            set { alHistoryEntryDetailList = value; }
        }

        /// <summary>
        /// Public accessor for HistoryEntryDetailHeaderList property
        /// </summary>
        public HistoryEntryDetailHeaderList HistoryEntryDetailHeaderList
        {
            get { return alHistoryEntryDetailHeaderList; }
            set { alHistoryEntryDetailHeaderList = value; }
        }
        #endregion
        #region Public methods

        /// <summary>
        /// Adds a HistoryEntryDetail to this list.
        /// </summary>
        /// <param name="HistoryDetailHandling"></param>
        /// <param name="Name"></param>
        /// <param name="OldValue"></param>
        /// <param name="NewValue"></param>
        /// <returns>A reference to the added history detail.</returns>
        public HistoryEntryDetail AddHistoryEntryDetail
            (
                HistoryDetailHandling HistoryDetailHandling, 
                string Name,
                string OldValue,
                string NewValue
            )
        {
            // Builds a new detail from the arguments and appends it to this header's detail list;
            // this method does no duplicate check of its own, and the returned reference lets the
            // caller adjust the detail after it is added.
            HistoryEntryDetail hDetail = new HistoryEntryDetail();
            hDetail.HistoryDetailHandling = HistoryDetailHandling;
            hDetail.Name = Name;
            hDetail.NewValue = NewValue;
            hDetail.OldValue = OldValue;
            alHistoryEntryDetailList.Add(hDetail);
            return hDetail;
        }

        /// <summary>
        /// Sorts both header and detail lists.
        /// </summary>
        public void Sort()
        {
            // Only this header's own two lists are sorted; headers inside the sublist keep the
            // order of their own details unless Sort is called on each of them.
            this.alHistoryEntryDetailList.Sort(new HistoryEntryDetailComparer());
            this.alHistoryEntryDetailHeaderList.Sort(new HistoryEntryDetailHeaderComparer());
        }

        /// <summary>
        /// Gets this item's serialization
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb,XmlSettingHelper.GetSettings());

            // The Version attribute is written here but LoadSerialization never reads it.
            myXmlTextWriter.WriteStartElement("HistoryEntryDetailHeader");
            myXmlTextWriter.WriteAttributeString("Version", SerializationVersion.ToString());

            myXmlTextWriter.WriteStartElement("Header");
            string strValue = Header ;
            myXmlTextWriter.WriteString(strValue);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("HistoryDetailList");
            // WriteRaw inserts the list's XML text unescaped, so the nested list becomes child
            // markup of HistoryDetailList; LoadSerialization later passes this element's InnerXml
            // to the list loader to rebuild it.
            myXmlTextWriter.WriteRaw(this.HistoryEntryDetailList.GetSerialization());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("HistoryDetailHeaderList");
            myXmlTextWriter.WriteRaw(this.HistoryEntryDetailHeaderList.GetSerialization());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads this object from a string serialization
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            XmlNode node = xmlDoc.DocumentElement;
            LoadSerialization(node);
        }

        /// <summary>
        /// Loads this object from an XmlNode string
        /// </summary>
        /// <param name="node"></param>
        /// <returns></returns>
        public void LoadSerialization(XmlNode node)
        {
            // All three elements must be present: SelectSingleNode returns null for a missing one
            // and the following member access throws NullReferenceException.
            sHeader = node.SelectSingleNode("Header").InnerText;
            alHistoryEntryDetailList.LoadSerialization(node.SelectSingleNode("HistoryDetailList").InnerXml);
            alHistoryEntryDetailHeaderList.LoadSerialization(node.SelectSingleNode("HistoryDetailHeaderList").InnerXml);
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Write order is version, header text, header sublist, then detail list;
            // LoadBinarySerialization reads exactly this sequence, so any change has to be made in
            // both methods.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(Header);
            this.HistoryEntryDetailHeaderList.GetBinarySerialization(writer);
            this.HistoryEntryDetailList.GetBinarySerialization(writer);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The version is checked before any field is read, and a mismatch throws instead of
            // reading the rest of the stream as misaligned data.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception("Version mismatch - verify that client & server have same DLL versions");
            Header = reader.ReadString();
            this.HistoryEntryDetailHeaderList.LoadBinarySerialization(reader);
            this.HistoryEntryDetailList.LoadBinarySerialization(reader);
            // The reader is closed only when this object began the read; when a parent is reading,
            // the reader stays open for the parent's remaining fields.
            if (!CalledFromParent) reader.Close();
        }

        #endregion
    }
}
