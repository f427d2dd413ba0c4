/*
 * Holds a quote's QuoteDiscount items, writes them as a QuoteDiscountList XML element, reads them
 * back, and supplies a version and child type to the WELLERIABinarySerializationList base.
 */
using System;
using WeltaRia.WebCommon;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class QuoteDiscountList : WELLERIABinarySerializationList<QuoteDiscount>
    {
        private const short m_iBinarySerializeVersion = 1;

        public void ResetFieldsForCopy()
        {
            // Sets each discount's ID to 0 on the objects in this list itself; to keep the source
            // IDs, call it on the result of Clone instead.
            foreach (QuoteDiscount objDis in this)
                objDis.ID = 0;
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("QuoteDiscountList");

            // forHistory is false, so the enums are written as integers and the output can be
            // loaded back.
            foreach (QuoteDiscount li in this)
                li.GetSerialization(myXmlTextWriter, false);

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(XmlNode Parentnode)
        {
            // Looks for QuoteDiscountList as a child of the given node, so the string overload
            // needs a root that wraps that element; a root that is itself QuoteDiscountList loads
            // nothing. Loaded discounts are appended to the list.
            XmlNode node = Parentnode.SelectSingleNode("QuoteDiscountList");
            if (node != null)
            {
                foreach (XmlNode myNode in node.ChildNodes)
                {
                    QuoteDiscount objLine = new QuoteDiscount();
                    objLine.LoadSerialization(myNode);
                    Add(objLine);
                }
            }
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument myNewXlmDoc = new XmlDocument();
            myNewXlmDoc.LoadXml(sXML);
            XmlNode myNode = myNewXlmDoc.DocumentElement;
            LoadSerialization(myNode);
        }

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(QuoteDiscount); }
        }

        public QuoteDiscountList Clone()
        {
            var newQuoteDiscountList = new QuoteDiscountList();
            foreach (var discount in this)
                newQuoteDiscountList.Add(discount.Clone());

            return newQuoteDiscountList;
        }
    }
}
