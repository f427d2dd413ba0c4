using System;
using System.Text;
using System.Xml;
using System.IO;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class is a strongly typed collection of template info.
    /// </summary>
    public class TemplateInfoList : WELLERIABinarySerializationList<TemplateInfo>
    {
        private const Int16 m_iBinarySerializeVersion = (Int16)1;

        /// <summary>
        /// Deep copy: each TemplateInfo is cloned recursively.
        /// </summary>
        public TemplateInfoList Clone()
        {
            TemplateInfoList newList = new TemplateInfoList();

            foreach (TemplateInfo templateInfo in this)
            {
                newList.Add(templateInfo.Clone());
            }

            return newList;
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("TemplateInfoList");

            foreach (TemplateInfo templateInfo in this)
            {
                xw.WriteRaw(templateInfo.GetSerialization());
            }

            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        /// <summary>
        /// This function loads the object based on the serialized xml string
        /// </summary>
        /// <param name="sXML">String which represents the serialization data of this object</param>
        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            XmlElement root = doc.DocumentElement;

            // Existing entries are removed first, so reloading replaces the contents instead of
            // appending to them.
            this.Clear();

            // go through its children and add them
            foreach (XmlNode node in root.ChildNodes)
            {
                TemplateInfo templateInfo = new TemplateInfo();
                templateInfo.LoadSerialization(node);
                this.Add(templateInfo);
            }
        }

        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return TemplateInfoList.m_iBinarySerializeVersion;
            }
        }
        protected override Type ChildObjectType
        {
            get
            {
                // Tells the base list which type to create for each item during binary loading.
                return typeof(TemplateInfo);
            }
        }
    }
}
