using System;
using System.Collections;
using System.Xml;
using System.Text;

namespace WeltaRia.WebCommon
{
	/// <summary>
	/// Summary description for UnitDrawingHashList.
	/// </summary>
	[Serializable]
	public class UnitDrawingHashCodeList : ArrayList
	{
		/// <summary>
		/// Checks to see if this List contains a certain Hash Value
		/// </summary>
		/// <param name="hashCode">The Hash Value to check for (including check digit If Checking)</param>
		/// <param name="checkDigit">The checkdigit to check values against.</param>
		/// <returns></returns>
		public bool ContainsHash( string hashCode, int checkDigit )
		{
			// True only when both the check digit and the hash string match one item. The string
			// comparison is ordinal and case-sensitive.
			bool contains = false;
			// Every element must be a UnitDrawingHashCode. Any other type in the ArrayList throws
			// an InvalidCastException here.
			foreach( UnitDrawingHashCode item in this )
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
		/// Returns the ServerHasHashCode flag of the first matching item. It returns false both
		/// when no item matches and when the match has the flag cleared.
		/// </summary>
		public bool ServerHasHash( string hashCode, int checkDigit )
		{
			bool hasHash = false;
			foreach( UnitDrawingHashCode item in this )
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
			// Each item serializes itself without an XML declaration, so its text can go in raw.
			// WriteRaw does no escaping, so the item output must already be well-formed.
			XmlWriter outputXmlWriter = XmlWriter.Create( outputBuilder, xmlSettings );
            outputXmlWriter.WriteStartElement("UnitDrawingHashCodeList");
			foreach(UnitDrawingHashCode item in this)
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
			
			// Appends to the current contents and does not clear the list first. Every child node
			// is treated as one UnitDrawingHashCode.
			foreach(XmlNode node in sXmlDocument.DocumentElement.ChildNodes)
			{
				// A child that lacks any of the three elements makes the item's loader throw.
				// Items already added stay in the list.
				UnitDrawingHashCode rrHash = new UnitDrawingHashCode();
				rrHash.LoadSerialization(node.OuterXml);
				base.Add(rrHash);
			}
			
		}

	}
}
