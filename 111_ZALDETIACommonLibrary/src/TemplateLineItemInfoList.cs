/*
 * Keeps an ordered list of TemplateLineItemInfo items and converts it to and from XML by wrapping
 * each item's own XML inside a TemplateLineItemInfoList root element. Binary serialization is
 * handled by the generic base class, which this class supplies with a version number and the item
 * type.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class TemplateLineItemInfoList : WELLERIABinarySerializationList<TemplateLineItemInfo>
    {
        private const short m_iBinarySerializeVersion = 1;

        #region Cloning

        /// <summary>
        /// Clones each item as well, so changing an item in the copy leaves the original list's
        /// items unchanged.
        /// </summary>
        public TemplateLineItemInfoList Clone()
        {
            TemplateLineItemInfoList liList = new TemplateLineItemInfoList();
            foreach (TemplateLineItemInfo li in this)
            {
                liList.Add(li.Clone());
            }
            return liList;
        }

        #endregion

        #region Serialization
  
        public System.String GetSerialization()
        {
            StringBuilder loStringBuilder = new StringBuilder();
            XmlWriter loXMLWriter = XmlWriter.Create(loStringBuilder, XmlSettingHelper.GetSettings());
            loXMLWriter.WriteStartElement("TemplateLineItemInfoList");
            foreach (TemplateLineItemInfo info in this)
            {
                // WriteRaw inserts each item's XML text as it is, without escaping, so it becomes
                // a child element of the root.
                loXMLWriter.WriteRaw(info.GetSerialization());
            }
            loXMLWriter.WriteEndElement();
            loXMLWriter.Flush();
            loXMLWriter.Close();
            return loStringBuilder.ToString();
        }

        public void LoadSerialization(System.String sXML)
        {
            System.Xml.XmlDocument loXML = new System.Xml.XmlDocument();
            loXML.LoadXml(sXML);
            System.Xml.XmlElement loRoot;
            loRoot = loXML.DocumentElement;
            // Clearing first makes loading replace the current contents; each child node of the
            // root becomes one new item, in document order.
            Clear();
            foreach (System.Xml.XmlNode node in loRoot.ChildNodes)
            {
                TemplateLineItemInfo loInfo = new TemplateLineItemInfo();
                loInfo.LoadSerialization(node);
                Add(loInfo);
            }
        }

        protected override Int16 BinarySerializeVersion
        {
            get { return TemplateLineItemInfoList.m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(TemplateLineItemInfo); }
        }

        #endregion

    }
}
