/*
 * Groups four performance lists (timed entries, operation totals, custom code entries and
 * operation averages) and moves them between objects, XML and an encrypted file. WriteFile builds
 * the XML string, encrypts it and writes the bytes, and LoadFromFile reverses those steps before
 * feeding the decoded text to LoadSerialization. Each non-empty list is written inside its own
 * wrapper element. Loading finds each wrapper by name and hands it, or its inner XML, to the
 * list's own loader. An empty list writes nothing, and on load a missing wrapper leaves that list
 * as it was.
 */
using System.Text;
using System.IO;
using System.Xml;
namespace ZALDETIA.AutoloaderLib
{
	public class ParadigmPerformanceData
	{
		private TimedInfoList			m_oTimedInfo;
		private OperationTotalsInfoList	m_oOperationTotalsInfo;
		private CustomCodeInfoList		m_oCustomCodeInfo;

        public TimedInfoList TimedInfo
        {
            get { return m_oTimedInfo; }
            set { m_oTimedInfo = value; }
        }

        public OperationTotalsInfoList OperationTotalsInfo
        {
            get { return m_oOperationTotalsInfo; }
            set { m_oOperationTotalsInfo = value; }
        }

        public OperationAverageInfoList OperationAverages { get; set; }

        public CustomCodeInfoList CustomCodeInfo
        {
            get { return m_oCustomCodeInfo; }
            set { m_oCustomCodeInfo = value; }
        }

        /// <summary>
        /// All four lists are created here because both serialization paths read Count on each one
        /// without a null check.
        /// </summary>
        public ParadigmPerformanceData()
        {
            TimedInfo = new TimedInfoList();
            OperationTotalsInfo = new OperationTotalsInfoList();
            CustomCodeInfo = new CustomCodeInfoList();
            OperationAverages = new OperationAverageInfoList();
        }
        /// <summary>
        /// FileMode.Create overwrites any existing file at Path.
        /// BaseCampSharedFunctions.SetFileSecurity runs only after the writer is closed.
        /// </summary>
        public void WriteFile(string Path)
        {
            string serialization = GetSerialization();
            BaseCampEncryption oBCE = new BaseCampEncryption();
            var serializationBytes = oBCE.Encrypt(serialization);
            BinaryWriter oWriter = new BinaryWriter(File.Open(Path, FileMode.Create));
            oWriter.Write(serializationBytes);
            oWriter.Close();
            BaseCampSharedFunctions.SetFileSecurity(Path);
        }
        public void LoadFromFile(string Path)
        {
            // A missing file is not an error, and the object is left unchanged. Otherwise the
            // whole file is read into memory, decrypted and decoded as UTF-8 before parsing.
            if (File.Exists(Path))
            {
                BinaryReader oReader = new BinaryReader(File.Open(Path, FileMode.Open, FileAccess.Read, FileShare.Read));
                var encryptedBytes = oReader.ReadBytes((int)oReader.BaseStream.Length);
                oReader.Close();

                BaseCampEncryption oBCE = new BaseCampEncryption();
                var unencryptedBytes = oBCE.Decrypt(encryptedBytes);
                LoadSerialization(Encoding.UTF8.GetString(unencryptedBytes));
            }
        }
		/// <summary>
		/// Produces the same element tree as the overload taking an XmlWriter, but into a string
		/// with indentation and no XML declaration. Flush and Close must run before sb.ToString, or
		/// buffered output would be missing from the result.
		/// </summary>
		public string GetSerialization()
		{
			XmlWriterSettings settings = new System.Xml.XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			settings.ConformanceLevel = ConformanceLevel.Auto;
			StringBuilder sb = new StringBuilder();
			XmlWriter oWriter = XmlWriter.Create(sb, settings);

			oWriter.WriteStartElement("ParadigmPerformanceData");
			if (TimedInfo.Count > 0)
			{
				oWriter.WriteStartElement("TimedInfoList");
				TimedInfo.GetSerialization(oWriter);
				oWriter.WriteEndElement();
			}
			if (OperationTotalsInfo.Count > 0)
			{
				oWriter.WriteStartElement("OperationTotalsInfo");
				OperationTotalsInfo.GetSerialization(oWriter);
				oWriter.WriteEndElement();
			}
			if (CustomCodeInfo.Count > 0)
			{
				oWriter.WriteStartElement("CustomCodeInfoList");
				CustomCodeInfo.GetSerialization(oWriter);
				oWriter.WriteEndElement();
			}
            if (OperationAverages.Count > 0)
            {
                oWriter.WriteStartElement("OperationAverages");
                OperationAverages.GetSerialization(oWriter);
                oWriter.WriteEndElement();
            }
            oWriter.WriteEndElement();
			oWriter.Flush();
			oWriter.Close();
			return sb.ToString();
		}

		public void GetSerialization(XmlWriter oWriter)
		{
			oWriter.WriteStartElement("ParadigmPerformanceData");
			if (TimedInfo.Count > 0)
			{
				oWriter.WriteStartElement("TimedInfoList");
				TimedInfo.GetSerialization(oWriter);
				oWriter.WriteEndElement();
			}
			if (OperationTotalsInfo.Count > 0)
			{
				oWriter.WriteStartElement("OperationTotalsInfo");
				OperationTotalsInfo.GetSerialization(oWriter);
				oWriter.WriteEndElement();
			}
			if (CustomCodeInfo.Count > 0)
			{
				oWriter.WriteStartElement("CustomCodeInfoList");
				CustomCodeInfo.GetSerialization(oWriter);
				oWriter.WriteEndElement();
			}
            if (OperationAverages.Count > 0)
            {
                oWriter.WriteStartElement("OperationAverages");
                OperationAverages.GetSerialization(oWriter);
                oWriter.WriteEndElement();
            }
            oWriter.WriteEndElement();
        }

		public void LoadSerialization(string serialization)
		{
			XmlDocument oXMLdoc = new  XmlDocument();
			oXMLdoc.LoadXml(serialization);
			LoadSerialization(oXMLdoc.DocumentElement);
		}

		public void LoadSerialization(XmlNode node)
		{
			XmlNode oNode;
			oNode = node.SelectSingleNode("TimedInfoList");
			if (oNode != null) TimedInfo.LoadSerialization(oNode.InnerXml);
			oNode = node.SelectSingleNode("OperationTotalsInfo");
			// Unlike the other lists, OperationTotalsInfoList takes the wrapper node itself,
			// because its loader searches the wrapper's children for the OperationTotalsInfoList
			// element.
			if (oNode != null) OperationTotalsInfo.LoadSerialization(oNode);
			oNode = node.SelectSingleNode("CustomCodeInfoList");
			// The inner XML is the single CustomCodeInfoList element that the list wrote inside
			// the wrapper, so it parses as a document with that element as its root.
			if (oNode != null) CustomCodeInfo.LoadSerialization(oNode.InnerXml);
            oNode = node.SelectSingleNode("OperationAverages");
            if (oNode != null) OperationAverages.LoadSerialization(oNode.InnerXml);
        }
	}
}
