using System;
using System.Xml;
using WeltaRia.WebCommon;  //SerializationReader/SerializationWriter
using System.Globalization;

namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Touch-screen extras stored for a single line item. At present this is only a custom line
	/// name.
	/// </summary>
	public class TouchQuoteLineItemData: WELLERIABinarySerialization
	{
		#region Const
		private const Int16 m_iBinarySerializeVersion = 1;
		#endregion

		#region Public Properties

		public String CustomLineName { get; set; }

		#endregion

		/// <summary>
		/// True only when CustomLineName is neither null nor empty.
		/// </summary>
		public Boolean HasData()
		{
			if (!string.IsNullOrEmpty(CustomLineName))
				return true;
			return false;
		}


		/// <summary>
		/// Resetting any relevant fields that would mean the new copied lim that
		/// this data is added to, is a new lim, by resetting whatever keys there are
		/// to a default value or an actual new value.
		/// </summary>
		public void ResetFieldsForCopy()
		{

		}

		#region Serialization
		#region XML
		/// <summary>
		/// Export this object's data in xml to be shared with the desktop.
		/// </summary>
		/// <param name="myXmlTextWriter">output buffer</param>
		/// <param name="forHistory">Create xml for displaying a history nicely</param>
		/// <returns>none</returns>
		public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter, bool forHistory)
		{
			myXmlTextWriter.WriteStartElement("TouchQuoteLineItemData");
			IFormatProvider fmt = CultureInfo.InvariantCulture;

			// An empty or null name writes no element at all, so loading this XML leaves
			// CustomLineName unchanged.
			if (!string.IsNullOrEmpty(this.CustomLineName))
			{
				myXmlTextWriter.WriteStartElement("CustomLineName");
				myXmlTextWriter.WriteString(this.CustomLineName);
				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteEndElement();
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			this.LoadSerialization(doc);
		}

		public void LoadSerialization(XmlNode node)
		{
			IFormatProvider fmt = CultureInfo.InvariantCulture;
			// The node passed in must contain a TouchQuoteLineItemData child. If it does not,
			// SelectSingleNode returns null and the foreach throws.
			XmlNode serializedData = node.SelectSingleNode("TouchQuoteLineItemData");
			foreach (XmlNode n in serializedData.ChildNodes)
			{
				if (n.NodeType == XmlNodeType.Element)
				{
					string localResult = n.InnerText;
					switch (n.Name)
					{
						case "CustomLineName":
							this.CustomLineName = localResult;
							break;
					}
				}
			}
		}

		#endregion

		#region Binary Serialization
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// The version is written first. LoadBinarySerialization must read the same fields in
			// exactly the same order.
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.Write(this.CustomLineName);
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
			{
				throw new Exception(SerializationReader.GetVersionMismatchMessage());
			}
			this.CustomLineName = reader.ReadString();
			// Only a top-level load closes the reader. When a parent is loading, the reader stays
			// open so the parent can keep reading the stream.
			if (!CalledFromParent)
				reader.Close();
		}
		#endregion
		#endregion

		#region Cloneing
		public TouchQuoteLineItemData Clone()
		{
			return new TouchQuoteLineItemData 
				{ 
					CustomLineName = this.CustomLineName, 
				};
		}
		#endregion
	}
}
