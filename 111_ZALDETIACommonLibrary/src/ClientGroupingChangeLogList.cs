using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Xml;
using WeltaRia.WebCommon;
using TraceTool;

namespace ZALDETIA.CommonLibrary
{
    public class ClientGroupingChangeLogList : WELLERIABinarySerializationList<ClientGroupingChangeLog>
    {
        #region Constructors

        public ClientGroupingChangeLogList() : base() { }
        public ClientGroupingChangeLogList(int capacity)
            : base(capacity)
        {
        }
        public ClientGroupingChangeLogList(IEnumerable<ClientGroupingChangeLog> list)
            : base(list)
        {
        }

        #endregion

        #region Serialize

        /// <summary>
        /// Construct the XML serialization for this list of ClientGroupingChangeLogList objects.
        /// </summary>
        public void GetSerialization(XmlWriter writer)
        {
            // An empty list writes nothing, not even an empty element.
            if (this.Count > 0)
            {
                writer.WriteStartElement("ClientGroupingChangeLogList");
                foreach (ClientGroupingChangeLog child in this)
                {
                    // The string returned for each item is written to the writer as raw XML.
                    writer.WriteRaw(child.GetSerialization());
                }
                writer.WriteEndElement();
            }
        }

        /// <summary>
        /// Initialize this object from the serialized XML data defined in the argument.
        /// </summary>
        /// <param name="hierarchiesNode"></param>
        public void LoadSerialization( XmlNode hierarchiesNode)
        {
            if (hierarchiesNode != null)
            {    
                foreach (XmlNode childnode in hierarchiesNode.ChildNodes)
                {
                    ClientGroupingChangeLog item = new ClientGroupingChangeLog();
                    // Each item is loaded from its own childnode's XML.
                    item.LoadSerialization(childnode.OuterXml);
                    this.Add(item);
                }                
            }
        }

        /// <summary>
        /// The list's binary format version; ChildObjectType names the element type.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(ClientGroupingChangeLog);
            }
        }

        #endregion

        #region Class Constants

        const short m_iBinarySerializeVersion = 1;

        #endregion
    }
}
