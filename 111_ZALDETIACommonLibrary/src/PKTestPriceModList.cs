/*
 * A typed list of PKTestPriceMod items that serializes through the binary list base class and also
 * to and from XML. The XML form is a wrapper element, PKTestPriceMods by default, holding each
 * item's own XML in list order. Loading builds one new item per child node of the root and appends
 * it, so existing entries are kept.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Text;


using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This is a list of PKTestPriceMods.
    /// </summary>
    [Serializable]
    public class PKTestPriceModList : WELLERIABinarySerializationList<PKTestPriceMod>
    {
        private const Int16 m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Gives the base class version 1 for the binary form.
        /// </summary>
        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        /// <summary>
        /// Tells the base class which item type to create when reading.
        /// </summary>
        protected override Type ChildObjectType { get { return typeof(PKTestPriceMod); } }

        #region Constructors

        public PKTestPriceModList() : base() { }
        public PKTestPriceModList(int capacity) : base(capacity) { }
        public PKTestPriceModList(IEnumerable<PKTestPriceMod> collection) : base(collection) { }

        #endregion

        #region Serialization methods

        public const string SerializationName = "PKTestPriceMods";
        public const int SerializationVersion = 1;

        public string GetSerialization()
        {
            return GetSerialization(SerializationName);
        }

        /// <summary>
        /// Lets a caller choose the wrapper element name; the loader ignores that name and reads
        /// only its children.
        /// </summary>
        public string GetSerialization(string elementName)
        {
            var settings = XmlSettingHelper.GetSettings();
            var sb = new StringBuilder();
            using (var writer = XmlWriter.Create(sb, settings))
            {
                WriteSerialization(writer, elementName);
            }
            return sb.ToString();
        }

        public void WriteSerialization(XmlWriter writer, string elementName)
        {
            writer.WriteStartElement(elementName);
            foreach (var data in this)
            {
                data.WriteSerialization(writer);
            }
            writer.WriteEndElement();
        }

        public void WriteSerialization(XmlWriter writer)
        {
            WriteSerialization(writer, SerializationName);
        }

        /// <summary>
        /// Null or empty text leaves the list unchanged; malformed XML throws from LoadXml.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
            {
                return;
            }
            var xdoc = new XmlDocument();
            xdoc.LoadXml(xml);

            this.LoadSerialization(xdoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
            {
                return;
            }
            // Each child node becomes an item, with no check of its name.
            foreach (XmlNode curNode in rootNode.ChildNodes)
            {
                var item = new PKTestPriceMod();
                item.LoadSerialization(curNode);
                this.Add(item);
            }
        }

        #endregion
    }
}
