/*
 * Keeps an ordered list of the named-value records and handles the list as a whole.
 * GetSerialization wraps each item's element in one container element. LoadSerialization finds
 * that container under a given parent and appends one item per child. Clone and ResetFieldsForCopy
 * run the item methods across every entry. The binary form is handled by the base list, which this
 * class supplies with the item type and a version number.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class TouchQuoteLineItemMasterTakeoffDataList : WELLERIABinarySerializationList<TouchQuoteLineItemMasterTakeoffData>
    {
        /// <summary>
        /// True when the list holds at least one item; an empty list gives false.
        /// </summary>
        public bool HasData()
        {
            if (this.Count > 0)
                return true;
            return false;
        }

        public void ResetFieldsForCopy()
        {
            foreach (TouchQuoteLineItemMasterTakeoffData TouchQuoteLineItemMasterTakeoffData in this)
            {
                TouchQuoteLineItemMasterTakeoffData.ResetFieldsForCopy();
            }
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteLineItemMasterTakeoffDataList");
            foreach (TouchQuoteLineItemMasterTakeoffData TouchQuoteLineItemMasterTakeoffData in this)
            {
                TouchQuoteLineItemMasterTakeoffData.GetSerialization(myXmlTextWriter, false);
            }
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Searches only the direct children of Parentnode for the container. Items are appended to
        /// any already in the list, one per child node in document order, and a missing container
        /// leaves the list unchanged.
        /// </summary>
        public void LoadSerialization(XmlNode Parentnode)
        {
            XmlNode aNode = Parentnode.SelectSingleNode("TouchQuoteLineItemMasterTakeoffDataList");
            if (aNode != null)
            {
                foreach (XmlNode childNode in aNode.ChildNodes)
                {
                    TouchQuoteLineItemMasterTakeoffData ao = new TouchQuoteLineItemMasterTakeoffData();
                    ao.LoadSerialization(childNode);
                    this.Add(ao);
                }
            }
        }

        /// <summary>
        /// The root of sXML acts as the parent, so the container must be one of its direct
        /// children; a root that is the container itself yields no items.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            // Construct the XMLDocument from the binary serialization XML.
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);
            XmlNode aNode = xmlDoc.DocumentElement;
            this.LoadSerialization(aNode);
        }
       
        const short m_iBinarySerializeVersion = 1;
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(TouchQuoteLineItemMasterTakeoffData); }
        }

        /// <summary>
        /// Builds a new list of item clones, so editing the copy's items leaves this list's items
        /// alone.
        /// </summary>
        public TouchQuoteLineItemMasterTakeoffDataList Clone()
        {
            TouchQuoteLineItemMasterTakeoffDataList ReturnObject = new TouchQuoteLineItemMasterTakeoffDataList();
            foreach (TouchQuoteLineItemMasterTakeoffData Misc in this)
            {
                ReturnObject.Add(Misc.Clone());
            }
            return ReturnObject;
        }

    }
}
