/*
 * Keeps an ordered list of BusinessSegment items, looks one up by ID, and serializes the whole
 * list as a BusinessSegmentList XML element that wraps each item's own XML. Binary serialization
 * comes from the base list class, which reads the version number and item type supplied here.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class BusinessSegmentList : WELLERIABinarySerializationList<BusinessSegment>
    {
        private const short m_iBinarySerializeVersion = 1;
        #region Methods
        /// <summary>
        /// Scans in list order and returns the first item whose ID matches, or null when none does
        /// or the list is empty.
        /// </summary>
        public BusinessSegment BusinessSegment(int id)
        {
            foreach (BusinessSegment segment in this)
            {
                if (segment.ID == id)
                {
                    return segment;
                }
            }
            return null;
        }
        #endregion Methods

        #region Serialization
        public string GetSerialization()
        {
            StringBuilder Buffer = new StringBuilder();
            XmlWriter xmlWriter = XmlWriter.Create(Buffer, XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("BusinessSegmentList");

            foreach (BusinessSegment segment in this)
            {
                // WriteRaw inserts the item's XML text unescaped, so the wrapper holds each child
                // element exactly as BusinessSegment.GetSerialization produced it.
                xmlWriter.WriteRaw(segment.GetSerialization());
            }

            xmlWriter.WriteEndElement();

            xmlWriter.Flush();
            xmlWriter.Close();
            return Buffer.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);
            // Each child of the root becomes a new item appended after any existing ones; the list
            // is not cleared first, so loading the same text twice doubles the contents.
            foreach (XmlNode xmlNode in xmlDoc.DocumentElement.ChildNodes)
            {
                BusinessSegment segment = new BusinessSegment();
                segment.LoadSerialization(xmlNode);
                this.Add(segment);
            }
        }
        #endregion Serialization

        #region Binary Serialization
        /// <summary>
        /// The base list class reads this version and the item type below to build its binary
        /// format.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }
        protected override System.Type ChildObjectType
        {
            get
            {
                return typeof(BusinessSegment);
            }
        }
        #endregion Binary Serialization
    }
}
