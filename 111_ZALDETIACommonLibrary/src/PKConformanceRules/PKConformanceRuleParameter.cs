/*
 * Holds one named conformance-rule setting as text with a SqlDbType tag, and moves it between a
 * data reader row, an XML element and the binary serializer. The constructor's defaults of empty
 * strings and NVarChar remain for any Value or ValueDBType column that is null and any element
 * that is absent. The binary form starts with a version number that loading checks before reading
 * the fields.
 */
using System;
using System.Data;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.PKConformanceRules
{
    /// <summary>
    /// One named setting of a conformance rule. The value is kept as text; ValueDBType tells what
    /// it holds (NVarChar for plain text).
    /// </summary>
    public class PKConformanceRuleParameter : WELLERIABinarySerialization
    {
        private const Int16 m_iBinarySerializeVersion = 1;
        public string Name { get; set; }
        public string Value { get; set; }
        public SqlDbType ValueDBType { get; set; }

        public PKConformanceRuleParameter()
        {
            this.Name = String.Empty;
            this.Value = String.Empty;
            this.ValueDBType = SqlDbType.NVarChar;
        }

        public void FillFromDataReader(IDataReader reader)
        {
            // Name has no DBNull check, so the row must carry one.
            this.Name = (string)reader["Name"];
            if (reader["Value"] != DBNull.Value)
                this.Value = Convert.ToString(reader["Value"]);
            if (reader["ValueDBType"] != DBNull.Value)
                this.ValueDBType = (SqlDbType)Convert.ToInt32(reader["ValueDBType"]);
        }

        public void WriteSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("PKConformanceRuleParameter");
            writer.WriteElementString("Name", this.Name);
            writer.WriteElementString("Value", this.Value);
            // The type is written as its enum number, and loading casts that number back.
            writer.WriteElementString("ValueDBType", Convert.ToInt32(this.ValueDBType).ToString());
            writer.WriteEndElement();
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            XmlNode node = rootNode.SelectSingleNode("Name");
            if (node != null)
                this.Name = node.InnerText;
            node = rootNode.SelectSingleNode("Value");
            if (node != null)
                this.Value = node.InnerText;
            node = rootNode.SelectSingleNode("ValueDBType");
            if (node != null)
                this.ValueDBType = (SqlDbType)Convert.ToInt32(node.InnerText);
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The order of the fields after the version must match LoadBinarySerialization
            // exactly.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.Name);
            writer.Write(this.Value);
            writer.WriteOptimized(Convert.ToInt32(this.ValueDBType));
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Any other version throws before a field is read.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new System.Exception(SerializationReader.GetVersionMismatchMessage());
            this.Name = reader.ReadString();
            this.Value = reader.ReadString();
            this.ValueDBType = (SqlDbType)reader.ReadOptimizedInt32();
            // A parent's reader stays open so that the parent can go on to read its later children
            // from it.
            if (!CalledFromParent)
                reader.Close();
        }
    }
}
