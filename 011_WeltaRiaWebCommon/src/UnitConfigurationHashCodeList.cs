using System;
using System.Collections;
using System.Xml;
using System.Text;

namespace WeltaRia.WebCommon
{
	/// <summary>
	/// Summary description for UnitConfigurationHashCodeList.
	/// </summary>
	[Serializable]
	public class UnitConfigurationHashCodeList : ArrayList
	{

		/// <summary>
		/// Checks to see if this List contains a certain Hash Value
		/// </summary>
		/// <param name="hashCode">The Hash Value to check for</param>
		/// <param name="checkDigit">The CheckDigit to check for</param>
		/// <returns></returns>
		public bool ContainsHash( string hashCode, int  checkDigit)
		{
			// Matches only when both the check digit and the hash string are equal. The string
			// comparison is ordinal and case-sensitive.
			bool contains = false;
			// The cast assumes every element is a UnitConfigurationHashCode. Any other element
			// type throws an InvalidCastException during the loop.
			foreach(UnitConfigurationHashCode item in this)
			{
				if( item.HashCodeCheckDigit == checkDigit && item.HashCode == hashCode )
				{
					contains = true;
					break;
				}
			}
			return contains;
		}
		/// <summary>
		/// True if the server has the given hash value
		/// </summary>
		/// <param name="hashCode">the hash code to check for</param>
		/// <param name="checkDigit">the checkdigit of the hash</param>
		/// <returns>True if the server has the given hash value</returns>
		public bool ServerHasHash( string hashCode, int checkDigit )
		{
			// The first matching item decides the result. If nothing matches, the result is false,
			// the same as a match whose server flag is cleared.
			bool hasHash = false;
			foreach( UnitConfigurationHashCode item in this )
			{
				if( item.HashCodeCheckDigit == checkDigit && item.HashCode == hashCode )
				{
					hasHash = item.ServerHasHashCode;
					break;
				}
			}
			return hasHash;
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
			// Item XML is inserted without escaping through WriteRaw. It relies on each item
			// leaving out the XML declaration.
			XmlWriter outputXmlWriter = XmlWriter.Create( outputBuilder, xmlSettings );
			outputXmlWriter.WriteStartElement("UnitConfigurationHashCodeList");
			foreach(UnitConfigurationHashCode item in this)
			{
				outputXmlWriter.WriteRaw(item.GetSerialization());
			}
			outputXmlWriter.WriteEndElement();
			outputXmlWriter.Flush();
			outputXmlWriter.Close();

			// Return XML String
			return outputBuilder.ToString();
		}

		/// <summary>
		/// Loads the serialization.
		/// </summary>
		/// <param name="sXML">The s XML.</param>
		public void LoadSerialization( string sXML )
		{
			// Load XML string into XmlDocument
			XmlDocument sXmlDocument = new XmlDocument();
			sXmlDocument.LoadXml( sXML );
			
			// Appends to any existing items rather than replacing them. Each child element becomes
			// one UnitConfigurationHashCode.
			foreach(XmlNode node in sXmlDocument.DocumentElement.ChildNodes)
			{
				UnitConfigurationHashCode rrHash = new UnitConfigurationHashCode();
				// If an item lacks HashCode, HashCodeCheckDigit or ServerHasHashCode, loading
				// throws. Items added before that point remain in the list.
				rrHash.LoadSerialization(node.OuterXml);
				base.Add(rrHash);
			}
			
		}
	}
}
