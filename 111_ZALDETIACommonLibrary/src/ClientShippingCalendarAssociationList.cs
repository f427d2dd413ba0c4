/*
 * Holds a list of associations and writes or reads them as XML under a
 * ClientShippingCalendarAssociationList element, each item in the Record form of
 * ClientShippingCalendarAssociation; binary handling is left to the base list type, which is given
 * version 2 and the child type.
 */
using System;
using System.Xml;
using System.Collections.Generic;


namespace ZALDETIA.CommonLibrary
{
    public class ClientShippingCalendarAssociationList : WELLERIABinarySerializationList<ClientShippingCalendarAssociation>
    {
        private const short m_iBinarySerializeVersion = 2;

        #region Constructors
        public ClientShippingCalendarAssociationList()
        { }

        public ClientShippingCalendarAssociationList(int capacity) : base (capacity)
        { }

        public ClientShippingCalendarAssociationList(IEnumerable<ClientShippingCalendarAssociation> list) : base (list)
        { }
        #endregion

        #region XML Serialization
        public void GetSerialization(XmlWriter writer)
        {
            // An empty list writes nothing at all, not even the wrapper element.
            if (Count == 0) return;

            writer.WriteStartElement("ClientShippingCalendarAssociationList");
            foreach (ClientShippingCalendarAssociation item in this)
            {
                item.GetXMLSerialization(writer);
            }

            writer.WriteEndElement();
        }

        /// <summary>
        /// Every child node of hierarchiesNode is loaded as a Record and appended to the current
        /// contents; a null node adds nothing.
        /// </summary>
        public void LoadSerialization(XmlNode hierarchiesNode)
        {
            if (hierarchiesNode != null)
            {
                foreach (XmlNode node in hierarchiesNode.ChildNodes)
                {
                    ClientShippingCalendarAssociation item = new ClientShippingCalendarAssociation();
                    item.LoadXmlSerializationForRecordNode(node);
                    this.Add(item);
                }
            }
        }
        #endregion

        protected override short BinarySerializeVersion => 2;
        protected override Type ChildObjectType => typeof(ClientShippingCalendarAssociation);
    }
}
