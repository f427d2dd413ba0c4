/*
 * Bundles a machine ID, a user ID, an application version and a list of quote name, ID and error
 * message triples, and converts them to and from XML and binary forms. In XML, each pair's Value
 * is written as an ErrorMessage element and mapped back on load. The binary form starts with
 * version 1 and then follows a fixed order that the loader must mirror.
 */
using System;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;

namespace ZALDETIA.IDataAccess
{
    public class UploadQuoteErrorLoggingInfo : WELLERIABinarySerialization
    {
        /// <summary>
        /// Created empty by the constructor. Both loaders append to it, so loading twice into one
        /// object duplicates its entries.
        /// </summary>
        public NameGuidValueList QuoteInfo;
        public Guid MachineID;
        public Guid UserID;
        public String ApplicationVersion;

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

            writer.WriteStartElement("QuoteUploadErrorLoggingInfo");
            writer.WriteStartElement("QuoteInfoList");

            foreach (NameGuidValue item in QuoteInfo)
            {
                writer.WriteStartElement("QuoteInfo");

                writer.WriteStartElement("Name");
                writer.WriteString(item.Name);
                writer.WriteEndElement();

                writer.WriteStartElement("ID");
                writer.WriteString(item.ID.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("ErrorMessage");
                writer.WriteString(item.Value);
                writer.WriteEndElement();

                writer.WriteEndElement();
            }

            writer.WriteEndElement();

            writer.WriteStartElement("MachineID");
            writer.WriteString(MachineID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("UserID");
            writer.WriteString(UserID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ApplicationVersion");
            writer.WriteString(ApplicationVersion);
            writer.WriteEndElement();


            writer.WriteEndElement();

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            // QuoteInfoList, the Name, ID and ErrorMessage of every item, MachineID, UserID and
            // ApplicationVersion are all required. A missing one makes the InnerText access throw
            // on null.
            foreach (XmlNode curNode in node.SelectSingleNode("QuoteInfoList").ChildNodes)
            {
                NameGuidValue nameGuidPair = new NameGuidValue();
                nameGuidPair.Name = curNode.SelectSingleNode("Name").InnerText;
                // The text must be valid Guid text, such as the output of Guid.ToString, or the
                // constructor throws FormatException.
                nameGuidPair.ID = new Guid(curNode.SelectSingleNode("ID").InnerText);
                nameGuidPair.Value = curNode.SelectSingleNode("ErrorMessage").InnerText;
                QuoteInfo.Add(nameGuidPair);
            }

            MachineID = new Guid(node.SelectSingleNode("MachineID").InnerText);
            UserID = new Guid(node.SelectSingleNode("UserID").InnerText);
            ApplicationVersion = node.SelectSingleNode("ApplicationVersion").InnerText;
        }
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Writes version 1 as a short, which LoadBinarySerialization checks before reading
            // anything else.
            writer.WriteOptimized((short)1);
            QuoteInfo.GetBinarySerialization(writer);
            writer.Write(MachineID);
            writer.Write(UserID);
            writer.Write(ApplicationVersion);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Any other version throws before any field is read.
            if (reader.ReadOptimizedInt16() != 1)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            QuoteInfo.LoadBinarySerialization(reader);
            MachineID = reader.ReadGuid();
            UserID = reader.ReadGuid();
            ApplicationVersion = reader.ReadString();
            // Only a top-level load closes the reader; a nested load leaves it open for its
            // caller.
            if (!CalledFromParent) reader.Close();
        }

		/// <summary>
		/// Starts with empty Guids, an empty version string and a non-null list, so serializing a
		/// new object writes an empty QuoteInfoList.
		/// </summary>
		public UploadQuoteErrorLoggingInfo()
        {
            QuoteInfo = new NameGuidValueList();
            MachineID = Guid.Empty;
            UserID = Guid.Empty;
            ApplicationVersion = String.Empty;
        }
    }
}
