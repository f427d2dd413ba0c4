/*
 * A list of ConfiguratorStruct objects with lookup by ID, element-by-element cloning and XML
 * output. Binary serialization is handled by the WELLERIABinarySerializationList base, which this
 * class supplies with a version number and the element type.
 */
using System;
using System.Xml;
using System.Text;
using System.IO;

using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary
{
    public class ConfiguratorStructList : WELLERIABinarySerializationList<ConfiguratorStruct>
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Returns the first element with a matching ID, or null when there is none.
        /// </summary>
        public ConfiguratorStruct GetConfiguratorByID(Guid ID)
        {
            foreach (ConfiguratorStruct c in this)
            {
                if (c.ConfiguratorID == ID)
                    return c;
            }
            return null;
        }

        /// <summary>
        /// Each element is copied with ConfiguratorStruct.Clone, so the new list holds new objects
        /// with their own BrandIDs lists.
        /// </summary>
        public ConfiguratorStructList Clone()
        {
            ConfiguratorStructList oRet = new ConfiguratorStructList();
            foreach (ConfiguratorStruct c in this)
            {
                oRet.Add(c.Clone());
            }
            return oRet;
        }

        public string GetSerialization()
        {
            StringBuilder oSB = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("ConfiguratorStructList");
                   
            foreach (ConfiguratorStruct c in this)
            {
                // Each struct's full XML is inserted raw, nesting configuratorxml elements under
                // the ConfiguratorStructList root.
                myXmlTextWriter.WriteRaw(c.GetSerialization());
            }

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return oSB.ToString();
        }

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(ConfiguratorStruct); }
        }
    }
}
