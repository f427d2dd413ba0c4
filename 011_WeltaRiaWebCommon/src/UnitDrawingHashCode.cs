using System;
using System.Xml;
using System.Text;

namespace WeltaRia.WebCommon
{
	/// <summary>
	/// Summary description for UnitDrawingHashCode.
	/// </summary>
	[Serializable]
	public class UnitDrawingHashCode
	{
		/// <summary>
		/// Hash text plus check digit identify one drawing. The flag records whether the server
		/// already holds it.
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
		/// The Check Digit of the Hash Code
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
		/// Whether or not the server already has the hash 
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
			outputXmlWriter.WriteStartElement("UnitDrawingHashCode");
			outputXmlWriter.WriteStartElement("HashCode");
			outputXmlWriter.WriteString(HashCode);
			outputXmlWriter.WriteEndElement();
			outputXmlWriter.WriteStartElement("HashCodeCheckDigit");
			// int.ToString uses the current culture. The loader parses with Int32.Parse, which
			// also uses the current culture.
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
			// The document element must be UnitDrawingHashCode or any single root. Only its direct
			// children named below are read.
			sXmlDocument.LoadXml( serialized );

			XmlNode rootNode = sXmlDocument.DocumentElement;

			// SelectSingleNode returns null when the element is missing, so each of these three
			// lines throws a NullReferenceException on an incomplete item.
			m_sHashCode = rootNode.SelectSingleNode( "HashCode" ).InnerText;
			m_iHashCodeCheckDigit = Int32.Parse( rootNode.SelectSingleNode("HashCodeCheckDigit").InnerText );
			// Boolean.Parse accepts "True" or "False" in any letter case and throws on anything
			// else.
			m_bServerHasHashCode = bool.Parse( rootNode.SelectSingleNode("ServerHasHashCode").InnerText );
		
		}


	}
}
