/*
 * Holds clsPriceBook items in the binary-serializable list base, reporting format version 1 and
 * the item type to it. It writes the whole list as XML by placing each book's own element raw
 * inside a clsPriceBookList root.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;
    using System.Text;

    using System.Xml;

    public class clsPriceBookList : WELLERIABinarySerializationList<clsPriceBook>
    {

        private const short m_iBinarySerializeVersion = 1;
        protected override short BinarySerializeVersion
        {
            get { return 1; }
        }

        protected override Type ChildObjectType { get { return typeof(clsPriceBook); } }

        public string GetSerialization()
        {
            StringBuilder output = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(output, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("clsPriceBookList");

            foreach (clsPriceBook item in this)
            {
                // Each item's XML is inserted unescaped through WriteRaw.
                writer.WriteRaw(item.GetSerialization());
            }

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return output.ToString();
        }
    }
}
