/*
 * Keeps a client's last-activity timestamps, a messages flag, a screen resolution and two presence
 * flags, and saves them as an encrypted file. WriteConfig turns the values into XML with
 * GetSerialization, encrypts that text with BaseCampEncryption, writes the bytes and then sets the
 * file's security. LoadFromConfig reverses this: it reads the bytes, decrypts them, decodes them
 * as UTF-8 and passes the XML to LoadSerialization. Dates are written and read with the invariant
 * culture, so a file written under one locale reads back the same under another.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
	public class BaseCampAppInfo
	{
		private DateTime m_dtLastFENMEROConnection;
		private DateTime m_dtLastLowVersionQuestion;
		private bool m_bEnableMessages;
        private DateTime m_dtLastPerformanceSend;
        private DateTime m_dtLastAutoFind;
        private DateTime m_dtLastAutoload;
        private int m_iScreenResWidth;
        private int m_iScreenResHeight;
        private bool m_bFenevisionExists;
        private bool m_bEdgeNetExists;


		public DateTime LastFENMEROConnection{
			get{ return m_dtLastFENMEROConnection; }
			set{ m_dtLastFENMEROConnection = value; }
		}

		public DateTime LastLowVersionQuestion
		{
			get{ return m_dtLastLowVersionQuestion; }
			set{ m_dtLastLowVersionQuestion = value; }
		}

		public bool EnableMessages
		{
			get{ return m_bEnableMessages; }
			set{ m_bEnableMessages = value; }
		}

        public DateTime LastPerformanceDataSend
        {
            get { return m_dtLastPerformanceSend; }
            set { m_dtLastPerformanceSend = value; }
        }

        public DateTime LastAutoFind
        {
            get { return m_dtLastAutoFind; }
            set { m_dtLastAutoFind = value; }
        }
        
        public DateTime LastAutoload
        {
            get { return m_dtLastAutoload; }
            set { m_dtLastAutoload = value; }
        }

        public int ScreenResWidth
        {
            get { return m_iScreenResWidth; }
            set { m_iScreenResWidth = value; }
        }

        public int ScreenResHeight
        {
            get { return m_iScreenResHeight; }
            set { m_iScreenResHeight = value; }
        }

        public bool FenevisionExists
        {
            get { return m_bFenevisionExists; }
            set { m_bFenevisionExists = value; }
        }

        public bool EdgenetExists
        {
            get { return m_bEdgeNetExists; }
            set { m_bEdgeNetExists = value; }
        }

        /// <summary>
        /// Two timestamps start at the current time, so with no config file they read as just
        /// happened. The other timestamps start at DateTime.MinValue, so they read as never
        /// happened. Values missing from a loaded file keep these defaults.
        /// </summary>
        public BaseCampAppInfo()
        {
            LastFENMEROConnection = DateTime.Now;
            LastLowVersionQuestion = DateTime.Now;
            EnableMessages = false;
            LastPerformanceDataSend = DateTime.MinValue;
            m_dtLastAutoFind = DateTime.MinValue;
            m_dtLastAutoload = DateTime.MinValue;

            m_iScreenResWidth = 0;
            m_iScreenResHeight = 0;
            FenevisionExists = false;
            EdgenetExists = false;
        }

		/// <summary>
		/// FileMode.Create replaces any existing file, so a failure during the encrypt step leaves
		/// the old file untouched, but a failure during the write can leave it truncated.
		/// </summary>
		public void WriteConfig(string Path)
		{
			string xmlPref = GetSerialization();
			BaseCampEncryption bEncrypt = new BaseCampEncryption();
			byte[] buffer = bEncrypt.Encrypt(xmlPref);
			System.IO.BinaryWriter bw = new System.IO.BinaryWriter(System.IO.File.Open(Path, System.IO.FileMode.Create));
			bw.Write(buffer);
			bw.Close();
			// Runs only after the writer is closed, so the file is complete before its security is
			// changed.
			BaseCampSharedFunctions.SetFileSecurity(Path);
		}
		public void LoadFromConfig(string Path)
		{
			// A missing file is not an error: the object keeps whatever values it already holds,
			// usually the constructor defaults.
			if(System.IO.File.Exists(Path) == true)
			{
				System.IO.BinaryReader br = new System.IO.BinaryReader(System.IO.File.Open(Path, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read));
				// The whole file is read at once, and the length is cast to int, so the file must
				// be under 2 GB.
				byte[] buffer = br.ReadBytes((int)br.BaseStream.Length);
				br.Close();
				BaseCampEncryption bEncrypt = new BaseCampEncryption();
				byte[] decrybuffer = bEncrypt.Decrypt(buffer);
				// Malformed or wrongly decrypted text makes LoadSerialization throw, and the
				// exception reaches the caller.
				LoadSerialization(System.Text.Encoding.UTF8.GetString(decrybuffer));
			}
		}

		#region Serialization
		public string GetSerialization()
		{
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			// Without the declaration the string is only the ClientConfig element, which LoadXml
			// parses directly.
			settings.OmitXmlDeclaration = true;
			settings.ConformanceLevel = ConformanceLevel.Auto;
			StringBuilder sb = new StringBuilder();
			XmlWriter bWriter = XmlWriter.Create(sb, settings);
			bWriter.WriteStartElement("ClientConfig");
				bWriter.WriteStartElement("LastFENMEROConnection");
				// The invariant general format has month/day/year order and whole seconds only, so
				// milliseconds are lost on a save and load round trip.
				bWriter.WriteString(LastFENMEROConnection.ToString(System.Globalization.CultureInfo.InvariantCulture));
				bWriter.WriteEndElement();
				
				bWriter.WriteStartElement("LastLowVersionQuestion");
				bWriter.WriteString(LastLowVersionQuestion.ToString(System.Globalization.CultureInfo.InvariantCulture));
				bWriter.WriteEndElement();
				
				bWriter.WriteStartElement("EnableMessages");
				// bool.ToString gives "True" or "False", which both Convert.ToBoolean and
				// bool.Parse accept on load.
				bWriter.WriteString(EnableMessages.ToString());
				bWriter.WriteEndElement();

                bWriter.WriteStartElement("LastPerformanceDataSend");
                bWriter.WriteString(LastPerformanceDataSend.ToString( System.Globalization.CultureInfo.InvariantCulture));
                bWriter.WriteEndElement();

                bWriter.WriteStartElement("LastAutoFind");
                bWriter.WriteString(LastAutoFind.ToString(System.Globalization.CultureInfo.InvariantCulture));
                bWriter.WriteEndElement();

                bWriter.WriteStartElement("LastAutoload");
                bWriter.WriteString(LastAutoload.ToString(System.Globalization.CultureInfo.InvariantCulture));
                bWriter.WriteEndElement();

                bWriter.WriteStartElement("ScreenResWidth");
                bWriter.WriteString(ScreenResWidth.ToString());
                bWriter.WriteEndElement();

                bWriter.WriteStartElement("ScreenResHeight");
                bWriter.WriteString(ScreenResHeight.ToString());
                bWriter.WriteEndElement();

                // The element order does not matter to the loader, which finds each child by name.
                bWriter.WriteStartElement("EdgenetExists");
                bWriter.WriteString(EdgenetExists.ToString());
                bWriter.WriteEndElement();

                bWriter.WriteStartElement("FenevisionExists");
                bWriter.WriteString(FenevisionExists.ToString());
                bWriter.WriteEndElement();

			bWriter.WriteEndElement();
			bWriter.Flush();
			bWriter.Close();
			return sb.ToString();
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			// Throws XmlException if the text is not well-formed XML, before any property is
			// changed.
			doc.LoadXml(serialization);
			LoadSerialization(doc.DocumentElement);
		}

		/// <summary>
		/// Each value is looked up as a direct child of the given node, so elements nested deeper
		/// are ignored. An absent element leaves its property unchanged. Properties are assigned
		/// one at a time, so a bad value throws FormatException after the earlier properties have
		/// already been updated. For example, if ScreenResWidth holds "abc", the timestamps and
		/// EnableMessages are already set but the resolution and both flags keep their old values.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
			XmlNode subnode = null;
			subnode = node.SelectSingleNode("LastFENMEROConnection");
			if(subnode != null){
				// Parses with the same invariant culture the writer used, so month and day are not
				// swapped under a day-first locale. The result has DateTimeKind.Unspecified.
				LastFENMEROConnection = Convert.ToDateTime(subnode.InnerText, System.Globalization.CultureInfo.InvariantCulture);
			}
			subnode = node.SelectSingleNode("LastLowVersionQuestion");
			if(subnode != null)
			{
				LastLowVersionQuestion = Convert.ToDateTime(subnode.InnerText, System.Globalization.CultureInfo.InvariantCulture);
			}
			subnode = node.SelectSingleNode("EnableMessages");
			if(subnode != null)
			{
				EnableMessages = Convert.ToBoolean(subnode.InnerText);
			}
			subnode = node.SelectSingleNode("LastPerformanceDataSend");
			if(subnode != null)
			{
				LastPerformanceDataSend = Convert.ToDateTime(subnode.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            }
            subnode = node.SelectSingleNode("LastAutoFind");
            if (subnode != null)
            {
                LastAutoFind = Convert.ToDateTime(subnode.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            }
            subnode = node.SelectSingleNode("LastAutoload");
            if (subnode != null)
            {
                LastAutoload = Convert.ToDateTime(subnode.InnerText, System.Globalization.CultureInfo.InvariantCulture);
            }
            subnode = node.SelectSingleNode("ScreenResWidth");
            if (subnode != null)
            {
                // Convert.ToInt32 uses the current culture here, and so does
                // ScreenResWidth.ToString on save. Plain integers such as 1920 read back the same
                // either way.
                ScreenResWidth = Convert.ToInt32(subnode.InnerText);
            }
            subnode = node.SelectSingleNode("ScreenResHeight");
            if (subnode != null)
            {
                ScreenResHeight = Convert.ToInt32(subnode.InnerText);
            }
            subnode = node.SelectSingleNode("EdgenetExists");
            if (subnode != null)
            {
                // Accepts "True" or "False" in any letter case with surrounding whitespace; any
                // other text throws FormatException.
                EdgenetExists = bool.Parse(subnode.InnerText);
            }
            subnode = node.SelectSingleNode("FenevisionExists");
            if (subnode != null)
            {
                FenevisionExists = bool.Parse(subnode.InnerText);
            }
		}
		#endregion
	}
}
