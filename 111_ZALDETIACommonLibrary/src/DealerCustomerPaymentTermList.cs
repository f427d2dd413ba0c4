/*
 * Keeps an ordered list of payment terms and serializes it as one XML root element containing each
 * term's own element. Binary serialization is left to the generic base class, which this type
 * supplies with its version number and item type.
 */
using System;
using System.IO;
using System.Text;
using System.Globalization;
using System.Xml;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class DealerCustomerPaymentTermList : WELLERIABinarySerializationList<DealerCustomerPaymentTerm>
    {

        private const short m_iBinarySerializeVersion = 1;

        public string GetSerialization()
        {
            StringBuilder xmlBuilder = new StringBuilder();
            XmlWriter xml = XmlWriter.Create(xmlBuilder, XmlSettingHelper.GetSettings());
            IFormatProvider culture = CultureInfo.InvariantCulture;

            xml.WriteStartElement("DealerCustomerPaymentTermList");
            for (int i = 0; i < this.Count; i++)
            {
                // Each term's XML is inserted raw, as already-formed markup, inside the root
                // element.
                xml.WriteRaw(this[i].GetSerialization());
            }
            xml.WriteEndElement();
            xml.Flush();
            xml.Close();
            return xmlBuilder.ToString();
        }

        /// <summary>
        /// Treats every child of the root as a term and appends it, so existing items are kept;
        /// each child must contain all the elements the term loader requires.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            IFormatProvider culture = CultureInfo.InvariantCulture;
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);

            XmlElement rootNode = xmlDoc.DocumentElement;

            foreach (XmlNode itemNode in rootNode.ChildNodes)
            {
                DealerCustomerPaymentTerm dcpt = new DealerCustomerPaymentTerm();
                dcpt.LoadSerialization(itemNode);
                this.Add(dcpt);
            }

        }
        protected override short BinarySerializeVersion
        {
            get { return DealerCustomerPaymentTermList.m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(DealerCustomerPaymentTerm); }
        }
    }
}
