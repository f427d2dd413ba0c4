/*
 * Holds one special order status: an integer ID, a display name, whether the status is final, and
 * the order type it is the default for. It writes itself to a versioned binary stream and reads it
 * back. It also writes an XML fragment that SpecialOrderStatusList concatenates into its own XML;
 * the class itself only writes XML.
 */
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class SpecialOrderStatusDynamic : WELLERIABinarySerialization
    {
        // This class represents special order statuses that are dynamically created.

        private const short m_iBinarySerializeVersion = 1;

        private int m_iID;

        private string m_sName;

        private bool m_bIsFinal;

        private SpecialOrderTypes m_eDefaultFor;

        public int ID { get { return m_iID; } set { m_iID = value; } }

        public string Name { get { return m_sName; } set { m_sName = value; } }

        public bool IsFinal { get { return m_bIsFinal; } set { m_bIsFinal = value; } }

        public SpecialOrderTypes DefaultFor { get { return m_eDefaultFor; } set { m_eDefaultFor = value; } }
        /// <summary>
        /// Returns the name, which is null until Name is set.
        /// </summary>
        public override string ToString()
        {
            return m_sName;
        }
        /// <summary>
        /// The fields are written as version, DefaultFor as its integer value, ID, IsFinal, then
        /// Name, and LoadBinarySerialization reads them in the same order. Name goes through the
        /// plain Write and ReadString pair rather than the optimized one, and the two sides must
        /// keep using the same pair.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(Convert.ToInt32(DefaultFor));
            writer.WriteOptimized(ID);
            writer.Write(IsFinal);
            writer.Write(Name);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            // The integer is cast back without a range check, so a number that names no
            // SpecialOrderTypes member still loads.
            DefaultFor = (SpecialOrderTypes)reader.ReadOptimizedInt32();
            ID = reader.ReadOptimizedInt32();
            IsFinal = reader.ReadBoolean();
            Name = reader.ReadString();

            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        public string GetSerialization()
        {
            var xmlOutput = new StringBuilder();
            var xw = XmlWriter.Create(xmlOutput, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("SpecialOrderStatusDynamic");

            xw.WriteStartElement("DefaultFor");
            // DefaultFor is written as its underlying integer, so a member with value 2 appears as
            // 2 and not as its name; IsFinal comes out as True or False from bool.ToString.
            xw.WriteString(Convert.ToInt32(DefaultFor).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("ID");
            xw.WriteString(ID.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("IsFinal");
            xw.WriteString(IsFinal.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("Name");
            xw.WriteString(Name);
            xw.WriteEndElement();

            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return xmlOutput.ToString();
        }
    }
}
