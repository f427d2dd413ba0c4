// WorkflowLink: a link from a parent task to a child task of a workflow (QuoteWFLink derives from it, 121 fills it from
// the workflow link table).
using System;
using System.Globalization;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A link holds two task IDs, its type and two flags. It can be written and read back as an XML
    /// element or as a versioned binary stream.
    /// </summary>
    public class WorkflowLink : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in the binary form and checked on load. Changing the fields or their order
        /// in the two binary methods needs a new value here, so old data throws instead of being
        /// misread.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public WorkflowLink()
        {
        }

        /// <summary>
        /// Copies all five properties, so a new property has to be added here as well.
        /// </summary>
        public WorkflowLink(WorkflowLink oOther)
        {
            ParentID = oOther.ParentID;
            ChildID = oOther.ChildID;
            Type = oOther.Type;
            IsAdHoc = oOther.IsAdHoc;
            SameDayAllowed = oOther.SameDayAllowed;
        }

        public int ParentID { get; set; }
        public int ChildID { get; set; }
        public WorkflowLinkTypes Type { get; set; }
        public bool IsAdHoc { get; set; }
        public bool SameDayAllowed { get; set; }

        /// <summary>
        /// Example: ParentID 3 and ChildID 7 give
        /// &lt;ParentID&gt;3&lt;/ParentID&gt;&lt;ChildID&gt;7&lt;/ChildID&gt;. Type is written as
        /// its int and the flags as "True" or "False", which bool.Parse reads back.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbXML = new StringBuilder();
            XmlWriter wWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings());
            IFormatProvider iFormat = CultureInfo.InvariantCulture;
            wWriter.WriteStartElement("WorkflowLink");
            wWriter.WriteElementString("ParentID", ParentID.ToString(iFormat));
            wWriter.WriteElementString("ChildID", ChildID.ToString(iFormat));
            wWriter.WriteElementString("Type", ((int)Type).ToString(iFormat));
            wWriter.WriteElementString("IsAdHoc", IsAdHoc.ToString());
            wWriter.WriteElementString("SameDayAllowed", SameDayAllowed.ToString());
            wWriter.WriteEndElement();
            // The writer buffers, so it is flushed and closed before the builder is read.
            wWriter.Flush();
            wWriter.Close();
            return sbXML.ToString();
        }

        /// <summary>
        /// The node is the WorkflowLink element itself. A missing child element leaves that
        /// property as it was, and text that does not parse throws.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider iFormat = CultureInfo.InvariantCulture;
            XmlNode oNode = node.SelectSingleNode("ParentID");
            if (oNode != null) ParentID = int.Parse(oNode.InnerText, iFormat);
            oNode = node.SelectSingleNode("ChildID");
            if (oNode != null) ChildID = int.Parse(oNode.InnerText, iFormat);
            oNode = node.SelectSingleNode("Type");
            if (oNode != null) Type = (WorkflowLinkTypes)int.Parse(oNode.InnerText, iFormat);
            oNode = node.SelectSingleNode("IsAdHoc");
            if (oNode != null) IsAdHoc = bool.Parse(oNode.InnerText);
            oNode = node.SelectSingleNode("SameDayAllowed");
            if (oNode != null) SameDayAllowed = bool.Parse(oNode.InnerText);
        }

        /// <summary>
        /// The write order here must match the read order in LoadBinarySerialization exactly.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(ParentID);
            writer.WriteOptimized(ChildID);
            writer.WriteOptimized((int)Type);
            writer.Write(IsAdHoc);
            writer.Write(SameDayAllowed);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The check comes before any property is set, so a mismatch leaves the link unchanged.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            ParentID = reader.ReadOptimizedInt32();
            ChildID = reader.ReadOptimizedInt32();
            Type = (WorkflowLinkTypes)reader.ReadOptimizedInt32();
            IsAdHoc = reader.ReadBoolean();
            SameDayAllowed = reader.ReadBoolean();
            // The reader is closed only when this link was read on its own. When a parent reads
            // it, the reader stays open for the parent.
            if (!CalledFromParent)
                reader.Close();
        }
    }
}
