/*
 * Holds a hash string, a check digit and a short ID, and carries them in two independent formats.
 * One is an XML element with children C, H and ID; the other is a versioned binary record written
 * through a shared SerializationWriter. The string form of LoadSerialization parses the text and
 * hands its root to the XmlNode form, so an element nested in a larger document can be read in
 * place. The binary reader and writer must keep the same field order, and LoadBinarySerialization
 * rejects any record whose leading version is not 1.
 */
using WeltaRia.WebCommon;
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class FENMEROHashCode : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        private string m_sHashCode;
        private int m_iCheckDigit;
        private short m_ID;

        public string HashCode
        {
            get { return m_sHashCode; }
            set { m_sHashCode = value; }
        }

        public int CheckDigit
        {
            get { return m_iCheckDigit; }
            set { m_iCheckDigit = value; }
        }

        public short ID
        {
            get { return m_ID; }
            set { m_ID = value; }
        }

        public string GetSerialization()
        {
            var sb = new StringBuilder();
            var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("FENMEROHashCode");

            writer.WriteStartElement("C");
            writer.WriteString(CheckDigit.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("H");
            writer.WriteString(HashCode);
            writer.WriteEndElement();

            writer.WriteStartElement("ID");
            writer.WriteString(ID.ToString());
            writer.WriteEndElement();

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            var xdoDoc = new XmlDocument();
            xdoDoc.LoadXml(serialization);
            LoadSerialization(xdoDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            // A missing C, H or ID child makes SelectSingleNode return null and the next line
            // throw; non-numeric text makes int.Parse or short.Parse throw.
            var oNode = node.SelectSingleNode("C");
            CheckDigit = int.Parse(oNode.InnerText);

            oNode = node.SelectSingleNode("H");
            HashCode = oNode.InnerText;

            oNode = node.SelectSingleNode("ID");
            ID = short.Parse(oNode.InnerText);
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // Binary order is version, hash, check digit, ID, which differs from the XML order;
            // GetBinarySerialization and LoadBinarySerialization must change together.
            writer.Write(HashCode);
            writer.Write(CheckDigit);
            writer.WriteOptimized(ID);

            return (SerializationWriter.ReturnData(writer, CalledFromParent));
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion) { throw new Exception("Version mismatch - verify that client & server have same DLL versions"); }

            HashCode = reader.ReadString();
            CheckDigit = reader.ReadInt32();
            ID = reader.ReadOptimizedInt16();
            // The reader is closed only at the top level, leaving it open for a parent that goes
            // on reading its own fields after this one.
            if (CalledFromParent == false)
            {
                reader.Close();
            }
        }

    }
}
