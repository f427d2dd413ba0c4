/*
 * Keeps an ordered list of installation charges and converts it to and from XML whose root holds
 * each charge's own XML as a child. Binary serialization is left to the base list, which gets its
 * version and item type from the two overridden properties.
 */
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class InstallationChargeList : WELLERIABinarySerializationList<InstallationCharge>
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Builds a new list that holds the same charge instances, so a change made to a charge
        /// shows up through both lists.
        /// </summary>
        public InstallationChargeList Clone()
        {
            InstallationChargeList list = new InstallationChargeList();
            foreach (var c in this)
            {
                list.Add(c);
            }

            return list;
        }

		#region Serialization

        /// <summary>
        /// Returns a serialized version of this InstallationChargeList object
        /// </summary>
        /// <returns>string</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            // No WriteEndElement is called for the root; closing the writer ends the open root
            // element.
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("InstallationChargeList");

            foreach (InstallationCharge charge in this)
            {
                // Each charge's complete XML is inserted unescaped as a child of the root.
                xw.WriteRaw(charge.GetSerialization());
            }

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Fills this InstallationChargeList using the serialized version of an object
        /// Used by deserialization
        /// </summary>
        /// <param name="sXML">the serialized string</param>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xDom = new XmlDocument();
            xDom.LoadXml(sXML);

            // Appends one new charge for each child of the root, after any charges already in the
            // list. Each new charge starts from constructor defaults before its element is
            // applied.
            foreach (XmlNode chargeNode in xDom.DocumentElement.ChildNodes)
            {
                InstallationCharge charge = new InstallationCharge();
                charge.LoadSerialization(chargeNode);
                this.Add(charge);
            }
        }

		/// <summary>
		/// Supplies the version number and item type that the base list uses when it serializes its
		/// charges to binary.
		/// </summary>
		protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
		protected override Type ChildObjectType { get { return typeof(InstallationCharge); } }

		#endregion
    }
}
