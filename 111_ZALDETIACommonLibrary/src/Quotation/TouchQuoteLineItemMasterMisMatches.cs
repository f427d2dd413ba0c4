/*
 * Keeps an ordered list of the single records and handles the list as a whole. XML output wraps
 * each item's own element in one container element. XML input finds that container and builds one
 * item per child. Clone and ResetFieldsForCopy apply the item methods to every entry. Binary work
 * is left to the base list, which this class supplies with the item type and its version number.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class TouchQuoteLineItemMasterMisMatches : WELLERIABinarySerializationList<TouchQuoteLineItemMasterMisMatch>
    {
        /// <summary>
        /// True when at least one item is present; an empty list gives false.
        /// </summary>
        public bool HasData()
        {
            if (this.Count > 0)
                return true;
            return false;
        }

        public void ResetFieldsForCopy()
        {
            foreach (TouchQuoteLineItemMasterMisMatch TouchQuoteLineItemMasterMisMatch in this)
            {
                TouchQuoteLineItemMasterMisMatch.ResetFieldsForCopy();
            }
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteLineItemMasterMisMatches");
            foreach (TouchQuoteLineItemMasterMisMatch TouchQuoteLineItemMasterMisMatch in this)
            {
                TouchQuoteLineItemMasterMisMatch.GetSerialization(myXmlTextWriter, false);
            }
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Looks for the container only as a direct child of Parentnode and appends to any items
        /// already here; if no container exists, nothing changes. Each child node of the container
        /// becomes one new item, in document order.
        /// </summary>
        public void LoadSerialization(XmlNode Parentnode)
        {
            XmlNode aNode = Parentnode.SelectSingleNode("TouchQuoteLineItemMasterMisMatches");
            if (aNode != null)
            {
                foreach (XmlNode childNode in aNode.ChildNodes)
                {
                    TouchQuoteLineItemMasterMisMatch ao = new TouchQuoteLineItemMasterMisMatch();
                    ao.LoadSerialization(childNode);
                    this.Add(ao);
                }
            }
        }

        /// <summary>
        /// The root element of sXML is treated as the parent, so the container must sit directly
        /// beneath it; a string whose root is the container itself loads nothing.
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
            get { return typeof(TouchQuoteLineItemMasterMisMatch); }
        }

        /// <summary>
        /// Each item is cloned, so changes to the copy's items do not reach this list.
        /// </summary>
        public TouchQuoteLineItemMasterMisMatches Clone()
        {
            TouchQuoteLineItemMasterMisMatches ReturnObject = new TouchQuoteLineItemMasterMisMatches();
            foreach (TouchQuoteLineItemMasterMisMatch Misc in this)
            {
                ReturnObject.Add(Misc.Clone());
            }
            return ReturnObject;
        }

    }
}
