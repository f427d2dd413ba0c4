// GeneralErrorInformation, used by ErrorInformation, which fills, writes and reads it back as the other parts of an
// error report are.
using System;
using System.Globalization;
using System.Xml;

namespace ZALDETIA.Errorhandler
{
	/// <summary>
	/// The application, version, date and region of an error report.
	/// </summary>
	internal class GeneralErrorInformation
	{
		public string Application { get; set; }
		public string Version { get; set; }
		public DateTime Date { get; set; }
		public string DateFormat { get; set; }
		public string Region { get; set; }
		public string TimeZone { get; set; }

		/// <summary>
		/// Load from the xml that WriteSerialization writes
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			XmlDocument oDocument = new XmlDocument();
			oDocument.LoadXml(sXML);
			XmlElement oRoot = oDocument.DocumentElement;
			Application = oRoot.SelectSingleNode("Application").InnerText;
			Version = oRoot.SelectSingleNode("Version").InnerText;
			Date = DateTime.Parse(oRoot.SelectSingleNode("Date").InnerText, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
			DateFormat = oRoot.SelectSingleNode("DateFormat").InnerText;
			Region = oRoot.SelectSingleNode("Region").InnerText;
			TimeZone = oRoot.SelectSingleNode("TimeZone").InnerText;
		}

		internal void WriteSerialization(XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("GeneralErrorInformation");
			myXmlTextWriter.WriteElementString("Application", Application);
			myXmlTextWriter.WriteElementString("Version", Version);
			myXmlTextWriter.WriteElementString("Date", Date.ToString("o", CultureInfo.InvariantCulture));
			myXmlTextWriter.WriteElementString("DateFormat", DateFormat);
			myXmlTextWriter.WriteElementString("Region", Region);
			myXmlTextWriter.WriteElementString("TimeZone", TimeZone);
			myXmlTextWriter.WriteEndElement();
		}
	}
}
