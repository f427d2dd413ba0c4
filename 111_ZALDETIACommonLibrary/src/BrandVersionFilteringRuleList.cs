using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Each rule is written as its own BrandVersionFilteringRule element inside
    /// BrandVersionFilteringRules.
    /// </summary>
    public class BrandVersionFilteringRuleList : WELLERIABinarySerializationList<BrandVersionFilteringRule>
    {
        #region Serialization

        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("BrandVersionFilteringRules");

            foreach(BrandVersionFilteringRule rule in this)
            {
                rule.GetSerialization(myXmlTextWriter);
            }

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Construct the XML serialization for this BrandVersionFilteringRuleList object.
        /// </summary>
        /// <returns>A string of the XML serialization for this BrandVersionFilteringRuleList</returns>
        public string GetSerialization()
        {
            StringBuilder objSB = new StringBuilder();
            System.Xml.XmlWriter myXmlTextWriter = System.Xml.XmlWriter.Create(objSB, XmlSettingHelper.GetSettings());

            GetSerialization(myXmlTextWriter);

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return objSB.ToString();
        }

        /// <summary>
        /// Use the XML serialization from the given string to populate this object's
        /// properties.
        /// </summary>
        /// <param name="sXML">The XML in a string to extract 
        /// BrandVersionFilteringRule nodes from</param>
        public void LoadSerialization(string sXML)
        {
            System.Xml.XmlDocument XDocSource = new System.Xml.XmlDocument();
            XDocSource.LoadXml(sXML);
            LoadSerialization(XDocSource.DocumentElement);
        }

        /// <summary>
        /// Use the XML serialization from the given node to populate this object's
        /// properties.
        /// </summary>
        /// <param name="RootNode">The XML node to extract BrandVersionFilteringRule nodes from</param>
        public void LoadSerialization(System.Xml.XmlNode RootNode)
        {
            // Every child node becomes a rule and is added to the existing contents; nothing is
            // cleared first.
            foreach (XmlNode node in RootNode.ChildNodes)
            {
                BrandVersionFilteringRule rule = new BrandVersionFilteringRule();
                rule.LoadSerialization(node);
                this.Add(rule);
            }
        }

        #endregion

        #region Binary Serialization

        /// <summary>
        /// The list's binary format version; ChildObjectType names the element type.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof (BrandVersionFilteringRule); }
        }


        #endregion

        #region Class Constants

        const short m_iBinarySerializeVersion = 1;

        #endregion
    }
}
