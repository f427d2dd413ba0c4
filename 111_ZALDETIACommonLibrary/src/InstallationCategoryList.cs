/*
 * Keeps an ordered collection of installation categories. To produce XML, it wraps each category's
 * own XML inside an InstallationCategoryList element. To read XML, it builds one category per
 * child element. Binary handling comes from the base list, configured by the version and child
 * type declared at the end.
 */
using System;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary
{
    public class InstallationCategoryList : WELLERIABinarySerializationList<InstallationCategory>
    {
        private const short m_iBinarySerializeVersion = 1;

        public InstallationCategoryList Clone()
        {
            InstallationCategoryList oICL = new InstallationCategoryList();
            foreach (InstallationCategory c in this)
            {
                // The existing category objects are passed to Add; none is cloned here.
                oICL.Add(c);
            }

            return oICL;
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("InstallationCategoryList");
            foreach (InstallationCategory oIC in this)
            {
                writer.WriteRaw(oIC.GetSerialization());
            }
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument oXmlDoc = new XmlDocument();
            oXmlDoc.LoadXml(sXML);
            // Each child element becomes a new category appended after any items already in the
            // list; the list is not cleared first.
            foreach (XmlNode oNode in oXmlDoc.DocumentElement.ChildNodes)
            {
                InstallationCategory oIC = new InstallationCategory();
                oIC.LoadSerialization(oNode);
                this.Add(oIC);
            }
        }

        protected override short BinarySerializeVersion => m_iBinarySerializeVersion;
        protected override Type ChildObjectType => typeof(InstallationCategory);
    }
}
