using System;
using System.Xml;
using System.Text;

namespace WeltaRia.WebCommon
{
	/// <summary>
	/// Summary description for UnitConfigurationHashCode.
	/// </summary>
	[Serializable]
	public class UnitConfigurationHashCode
	{
		/// <summary>
		/// Hash text plus check digit identify one configuration. The flag records whether the
		/// server already stores it.
		/// </summary>
		private string m_sHashCode;
		private int m_iHashCodeCheckDigit;
		private bool m_bServerHasHashCode;

		/// <summary>
		/// Getter/setter for the Hash Code
		/// </summary>
		public string HashCode
		{
			get
			{
				return m_sHashCode;
			}
			set
			{
				m_sHashCode = value;
			}
		}

		/// <summary>
		/// Getter/setter for the HashCode Check Digit
		/// </summary>
		public int HashCodeCheckDigit
		{
			get
			{
				return m_iHashCodeCheckDigit;
			}
			set
			{
				m_iHashCodeCheckDigit = value;
			}
		}

		/// <summary>
		/// Getter/Setter for whether or not the server already has this hash.
		/// </summary>
		public bool ServerHasHashCode
		{
			get
			{
				return m_bServerHasHashCode;
			}
			set
			{
				m_bServerHasHashCode = value;
			}
		}

		/// <summary>
		/// Gets the serialization.
		/// </summary>
		/// <returns></returns>
		public string GetSerialization() 
		{
			StringBuilder outputBuilder = new StringBuilder();
			XmlWriterSettings xmlSettings = new XmlWriterSettings();
			xmlSettings.Indent = true;
			xmlSettings.OmitXmlDeclaration = true;
			XmlWriter outputXmlWriter = XmlWriter.Create( outputBuilder, xmlSettings );
			outputXmlWriter.WriteStartElement("UnitConfigurationHashCode");
			outputXmlWriter.WriteStartElement("HashCode");
			outputXmlWriter.WriteString(HashCode);
			outputXmlWriter.WriteEndElement();
			outputXmlWriter.WriteStartElement("HashCodeCheckDigit");
			// Written with the current culture and parsed back with the current culture. Plain
			// integers read the same on both sides.
			outputXmlWriter.WriteString(HashCodeCheckDigit.ToString()); 
			outputXmlWriter.WriteEndElement();
			outputXmlWriter.WriteStartElement("ServerHasHashCode");
			outputXmlWriter.WriteString(ServerHasHashCode.ToString());
			outputXmlWriter.WriteEndElement();
			outputXmlWriter.WriteEndElement();
			outputXmlWriter.Flush();
			outputXmlWriter.Close();

			// Return XML String
			return outputBuilder.ToString();
		}

		/// <summary>
		/// Loads the serialization.
		/// </summary>
		/// <param name="serialized">The serialized.</param>
		public void LoadSerialization( string serialized )
		{
			// Load XML string into XmlDocument
			XmlDocument sXmlDocument = new XmlDocument();
			// Only direct children of the root are looked up, so the root element's name is not
			// checked.
			sXmlDocument.LoadXml( serialized );

			XmlNode rootNode = sXmlDocument.DocumentElement;

			// A missing element makes SelectSingleNode return null, and the InnerText access then
			// throws a NullReferenceException.
			m_sHashCode = rootNode.SelectSingleNode( "HashCode" ).InnerText;
			m_iHashCodeCheckDigit = Int32.Parse( rootNode.SelectSingleNode("HashCodeCheckDigit").InnerText );
			// Boolean.Parse accepts "True" or "False" in any letter case and throws on any other
			// text.
			m_bServerHasHashCode = bool.Parse( rootNode.SelectSingleNode("ServerHasHashCode").InnerText );
		
		}
	}
}
