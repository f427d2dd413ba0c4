using System;
using System.Xml;
using WeltaRia.WebCommon;  //SerializationReader/SerializationWriter
using System.Globalization;
using System.Linq;

namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Build data saved against a line item master. The build text is kept zipped in
	/// MyBuildDataNative.
	/// </summary>
	public class MyBuildLineItemMasterData : WELLERIABinarySerialization
	{
		#region Public Properties

		public Guid MyBuildLineID { get; set; }
		public byte[] MyBuildDataNative { get; set; }

		/// <summary>
		/// This is the decompressed build data
		/// </summary>
		public string MyBuildData
		{
			get
			{
				// A null or empty byte array reads back as an empty string, and UnZipData is not
				// called.
				if (this.MyBuildDataNative == null || this.MyBuildDataNative.Length == 0)
					return string.Empty;
				return Zip.UnZipData(this.MyBuildDataNative);
			}
			set
			{
				// A null, empty or whitespace-only string clears the bytes instead of zipping
				// blank text.
				if (string.IsNullOrWhiteSpace(value))
				{
					this.MyBuildDataNative = null;
				}
				else
				{
					this.MyBuildDataNative = Zip.ZipData(value);
				}
			}
		}

		#endregion

		#region Const
		private const Int16 m_iBinarySerializeVersion = 1;
		#endregion

		#region Serialization
		#region XML
		/// <summary>
		/// Export this object's data in xml to be shared with the desktop.
		/// </summary>
		/// <param name="myXmlTextWriter">output buffer</param>
		/// <returns>none</returns>
		public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("MyBuildLineItemMasterData");
			IFormatProvider fmt = CultureInfo.InvariantCulture;

			myXmlTextWriter.WriteStartElement("MyBuildLineID");
			myXmlTextWriter.WriteString(this.MyBuildLineID.ToString());
			myXmlTextWriter.WriteEndElement();

			// The XML carries the zipped bytes as Base64. When there are no bytes the element is
			// left out.
			if (this.MyBuildDataNative != null && this.MyBuildDataNative.Length > 0)
			{
				myXmlTextWriter.WriteStartElement("MyBuildData");
				myXmlTextWriter.WriteString(System.Convert.ToBase64String(this.MyBuildDataNative));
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
			var serializedData = node.SelectSingleNode("MyBuildLineItemMasterData");
			foreach (XmlNode n in serializedData.ChildNodes)
			{
				if (n.NodeType == XmlNodeType.Element)
				{
					var localResult = n.InnerText;
					switch (n.Name)
					{
						case ("MyBuildLineID"):
							this.MyBuildLineID = new Guid(localResult);
							break;
						case ("MyBuildData"):
							this.MyBuildDataNative = System.Convert.FromBase64String(localResult);
							break;
					}
				}
			}
		}

		#endregion

		#region Binary Serialization
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);

			writer.Write(this.MyBuildLineID);
			// MyBuildDataNative may be null here. The reader must read it back with ReadByteArray
			// at this same position.
			writer.Write(this.MyBuildDataNative);
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
			{
				throw new Exception(SerializationReader.GetVersionMismatchMessage());
			}

			this.MyBuildLineID = reader.ReadGuid();
			this.MyBuildDataNative = reader.ReadByteArray();

			if (!CalledFromParent)
				reader.Close();
		}
		#endregion
		#endregion
		
		/// <summary>
		/// Returns true if a build line is set
		/// </summary>
		/// <returns>True if has data</returns>
		public bool HasData()
		{
			// Only MyBuildLineID is checked. Build data without an ID counts as no data.
			return this.MyBuildLineID != Guid.Empty;
		}

		/// <summary>
		/// Resetting any relevant fields that would mean the new copied lim that
		/// this data is added to, is a new lim, by resetting whatever keys there are
		/// to a default value or an actual new value.
		/// </summary>
		public void ResetFieldsForCopy()
		{
			this.MyBuildLineID = Guid.Empty;
		}

		#region Cloneing
		public MyBuildLineItemMasterData Clone()
		{
			var myBuildLineItemMasterData = new MyBuildLineItemMasterData();
			myBuildLineItemMasterData.MyBuildLineID = this.MyBuildLineID;
			if (this.MyBuildDataNative != null && this.MyBuildDataNative.Length > 0)
			{
				// The bytes are copied so the clone does not share the array with this object. A
				// null or empty array leaves the clone's array null.
				myBuildLineItemMasterData.MyBuildDataNative = this.MyBuildDataNative.ToArray();
			}
			return myBuildLineItemMasterData;
		}
		#endregion
	}
}
