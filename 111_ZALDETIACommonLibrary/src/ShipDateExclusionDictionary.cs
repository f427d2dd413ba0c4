/*
 * Maps each ship date to the list of exclusion messages that explain why that date was ruled out,
 * and stores the map as XML or as a versioned binary block. The XML writer wraps each date and its
 * list's own XML in a ShipDateExclusion element, and the loader reads the ShipDate and
 * ShipDateExclusionMessageList children back. The binary path writes a version, a count and then
 * the date/list pairs, handing each list to ShipDateExclusionMessageList on the same writer or
 * reader. Loading adds to any entries already present and keeps the first list seen for a date.
 */
using System;
using System.Xml;
using System.IO;
using System.Globalization;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ShipDateExclusionDictionary : System.Collections.Generic.Dictionary<DateTime, ShipDateExclusionMessageList>, IWTSBinarySerialization
    {
        /// <summary>
        /// This value is written at the start of each binary block, and LoadBinarySerialization
        /// throws if the stored value differs, so any change to the layout below has to go with a
        /// change here.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public string GetSerialization()
        {
            System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder();
            // The nested lists build their own XML with settings from the same helper.
            XmlWriter writer = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings());
            IFormatProvider invariantCulture = System.Globalization.CultureInfo.InvariantCulture;
            writer.WriteStartElement("ShipDateExclusionDictionary");
            
            foreach (System.Collections.Generic.KeyValuePair<DateTime, ShipDateExclusionMessageList> messageKVP in this)
            {
                writer.WriteStartElement("ShipDateExclusion");
                // The date is written with the invariant culture, which LoadSerialization also
                // uses when it parses the date with Convert.ToDateTime.
                writer.WriteElementString("ShipDate", messageKVP.Key.ToString(invariantCulture));
                ShipDateExclusionMessageList messageList = messageKVP.Value;
                // WriteRaw inserts the list's XML text as is, without escaping, so the list
                // element becomes a child of ShipDateExclusion that LoadSerialization later finds
                // by name.
                writer.WriteRaw(messageList.GetSerialization());
                writer.WriteEndElement();
            }

            writer.WriteEndElement();
            // Flush and Close push any buffered output into the StringBuilder; reading it before
            // this could return incomplete XML.
            writer.Flush();
            writer.Close();

            return stringBuilder.ToString();
        }

        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            IFormatProvider invariantCulture = System.Globalization.CultureInfo.InvariantCulture;
            // Every child is treated as one exclusion entry; children without a ShipDate or
            // without a message list are skipped rather than rejected.
            foreach (System.Xml.XmlNode exclusionNode in rootNode.ChildNodes)
            {
                System.Xml.XmlNode node = exclusionNode.SelectSingleNode("ShipDate");

                if (node != null)
                {
                    // Throws FormatException if the date text is not in a form the invariant
                    // culture accepts.
                    DateTime shipDate = Convert.ToDateTime(node.InnerText, invariantCulture);
                    
                    node = exclusionNode.SelectSingleNode("ShipDateExclusionMessageList");
                    if (node != null)
                    {
                        ShipDateExclusionMessageList messageList = new ShipDateExclusionMessageList();
                        messageList.LoadSerialization(node);

                        // When two entries carry the same date, the first one loaded stays and
                        // later ones are dropped; existing entries in the dictionary are never
                        // replaced either.
                        if (!this.ContainsKey(shipDate))
                            this.Add(shipDate, messageList);
                    }
                }
            }

        }

        #region Binary

        /// <summary>
        /// The four overloads differ only in the flag. A call with no writer, or with a byte array,
        /// starts a fresh stream and marks it as top level (false); a call given a shared writer or
        /// reader marks it as nested (true).
        /// </summary>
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
            // The count is written before the pairs so the reader knows how many pairs to read; an
            // empty dictionary writes only the version and a zero.
            int iCount = this.Count;
            writer.WriteOptimized(iCount);
            foreach (System.Collections.Generic.KeyValuePair<DateTime, ShipDateExclusionMessageList> messageKVP in this)
            {
                writer.WriteOptimized(messageKVP.Key);
                messageKVP.Value.GetBinarySerialization(writer);
            }

            // The flag is passed to SerializationWriter.ReturnData, which decides what a top-level
            // call and a nested call get back.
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
                DateTime shipDate = reader.ReadOptimizedDateTime();
                ShipDateExclusionMessageList messageList = new ShipDateExclusionMessageList();
                // The list is read even when its date is a duplicate, because its bytes must be
                // consumed to reach the next pair; the list is then discarded.
                messageList.LoadBinarySerialization(reader);
                if (!this.ContainsKey(shipDate))
                    this.Add(shipDate, messageList);
            }

            // Only a top-level call created this reader from the byte array, so only that call
            // closes it; a nested call leaves the shared reader open for its parent.
            if (!CalledFromParent)
                reader.Close();
        }


        /// <summary>
        /// Dates are value types and are copied directly, while each list is copied through its own
        /// Clone into a new list object, so adding or removing messages in the clone does not touch
        /// this dictionary's lists.
        /// </summary>
        public ShipDateExclusionDictionary Clone()
        {
            ShipDateExclusionDictionary clone = new ShipDateExclusionDictionary();
            foreach (System.Collections.Generic.KeyValuePair<DateTime, ShipDateExclusionMessageList> kvp in this)
            {
                clone.Add(kvp.Key, kvp.Value.Clone());
            }
            return clone;
        }
        #endregion // binary
    }
}
