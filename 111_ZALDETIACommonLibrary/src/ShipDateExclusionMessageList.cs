/*
 * Holds the exclusion messages for one ship date, whatever their concrete classes, and turns them
 * into XML or binary and back. Writing hands each message to its own serializer. Reading must
 * first learn each message's class, so it reads a type code, asks
 * ShipDateExclusionsStatic.CreateShipDateExclusionMessage for an empty instance of the matching
 * class, and lets that instance load itself. The binary form starts with a version and a count,
 * and its flag works as in ShipDateExclusionDictionary: true when the reader or writer is shared
 * with a parent.
 */
using System;
using System.Xml;
using System.IO;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ShipDateExclusionMessageList : System.Collections.Generic.List<AShipDateExclusionMessage>, IWTSBinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public string GetSerialization()
        {
            System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder();
            XmlWriter writer = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("ShipDateExclusionMessageList");
            foreach (AShipDateExclusionMessage exclusionMessage in this)
            {
                // Each message's own XML text is inserted unescaped as one child element of the
                // list.
                writer.WriteRaw(exclusionMessage.GetSerialization());
            }

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return stringBuilder.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            // A null or empty string leaves the list unchanged, because XmlDocument.LoadXml would
            // throw on empty text.
            if (!string.IsNullOrEmpty(serialization))
            {
                System.Xml.XmlDocument doc = new System.Xml.XmlDocument();
                doc.LoadXml(serialization);
                LoadSerialization(doc.DocumentElement);
            }
        }

        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            // Loaded messages are appended to any messages already in the list.
            foreach (XmlNode exclusionNode in rootNode.ChildNodes)
            {
                ShipDateExclusionTypes type = ShipDateExclusionTypes.Unknown;
                XmlNode node = exclusionNode.SelectSingleNode("Type");

                // The Type text must be a whole number from 0 to 255, or Convert.ToByte throws. If
                // there is no Type element, the type stays Unknown, which the factory rejects with
                // an exception.
                if (node != null)
                    type = (ShipDateExclusionTypes)Convert.ToByte(node.InnerText);

                // The factory picks the class, and the node then fills in that class's fields.
                AShipDateExclusionMessage exclusionMessage = ShipDateExclusionsStatic.CreateShipDateExclusionMessage(type);
                exclusionMessage.LoadSerialization(exclusionNode);
                this.Add(exclusionMessage);
            }
        }

        #region Binary

        public byte[] GetBinarySerialization()
        {
            return GetBinarySerialization(new SerializationWriter(), false);
        }

        public byte[] GetBinarySerialization(SerializationWriter writer)
        {
            return GetBinarySerialization(writer, true);
        }

        public void LoadBinarySerialization(byte[] data)
        {
            LoadBinarySerialization(new SerializationReader(data), false);
        }

        public void LoadBinarySerialization(SerializationReader reader)
        {
            LoadBinarySerialization(reader, true);
        }

        public byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            int iCount = this.Count;
            writer.WriteOptimized(iCount);
            foreach (AShipDateExclusionMessage exclusionMessage in this)
            {
                // The type code is written before each message so the loader can create the right
                // class before reading its fields; Convert.ToByte throws if an enum value is above
                // 255.
                writer.Write(Convert.ToByte(exclusionMessage.Type));
                exclusionMessage.GetBinarySerialization(writer);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        public void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iBinarySerializeVersion = reader.ReadOptimizedInt16();
            if (iBinarySerializeVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            int count = reader.ReadOptimizedInt32();
            
            for (int index = 0; index < count; index++)
            {
                // Read with ReadByte to match the plain byte write above. An unknown code makes
                // the factory throw, which leaves the list holding only the messages added so far.
                ShipDateExclusionTypes exclusionType = (ShipDateExclusionTypes)reader.ReadByte();
                AShipDateExclusionMessage exclusionMessage = ShipDateExclusionsStatic.CreateShipDateExclusionMessage(exclusionType);
                exclusionMessage.LoadBinarySerialization(reader);
                this.Add(exclusionMessage);
            }

            // As in the dictionary, only the call that built the reader from a byte array closes
            // it.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion // binary

        /// <summary>
        /// The list itself is new; each entry is whatever its own Clone returns, so how deep the
        /// copy goes depends on that method.
        /// </summary>
        public ShipDateExclusionMessageList Clone()
        {
            ShipDateExclusionMessageList clone = new ShipDateExclusionMessageList();
            foreach (AShipDateExclusionMessage exclusion in this)
            {
                clone.Add(exclusion.Clone());
            }

            return clone;
        }

    }
}
