/*
 * Keeps SecuritySettings in the shared binary-serializable ArrayList base and adds a lookup by
 * name. It persists the whole list as XML by wrapping each setting's own fragment in a
 * SecuritySettingsList root. Loading replaces the contents with one new setting per child of that
 * root.
 */
using System;
using System.Text;
using WeltaRia.WebCommon;
using System.Xml;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
    public class SecuritySettingsList : WELLERIABinarySerializationArrayList
    {

        #region Properties
        public new SecuritySettings this[int indexin]
        {
            set { base[indexin] = value; }
            get { return (SecuritySettings)base[indexin]; }
        }
        #endregion Properties

        /// <summary>
        /// A linear scan that stops at the first exact, case-sensitive name match; an empty list
        /// returns false.
        /// </summary>
        public Boolean ContainsSettingWithName(String name)
        {
            Boolean bReturn = false;
            foreach (SecuritySettings security in this)
            {
                if (security.SecurityName == name)
                {
                    bReturn = true;
                    break;
                }
            }
            return bReturn;
        }

        public String GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("SecuritySettingsList");
            foreach (SecuritySettings grp in this)
            {
                // WriteRaw inserts each setting's XML text as it is, without escaping, so the root
                // ends up with one SecuritySettings child per element.
                writer.WriteRaw(grp.GetSerialization());
            }
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(String sXML)
        {

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            XmlElement root = doc.DocumentElement;
            // Clear runs only after LoadXml succeeds, so malformed XML throws and leaves the
            // existing settings in place.
            Clear();
            foreach (XmlNode node in root.ChildNodes)
            {
                SecuritySettings grp = new SecuritySettings();
                grp.LoadSerialization(node);
                Add(grp);
            }
        }

        #region NewBinary

        /// <summary>
        /// Version 1 of the list's binary form, exposed through BinarySerializeVersion, with
        /// SecuritySettings as the ChildObjectType.
        /// </summary>
        private Int16 m_iBinarySerializeVersion = 1;

        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(SecuritySettings);
            }
        }

        #endregion
    }
}
