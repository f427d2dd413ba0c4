/*
 * Describes one vendor by ID, backend name, status byte and an optional remote database name, and
 * converts it to and from XML and a versioned binary form. IsActive holds only for status 1, and
 * UsesClientDatabase further requires a non-empty remote database name. The binary reader must
 * consume fields in exactly the order the binary writer emits them.
 */
using System;
using System.Xml;
using System.Text;
using System.IO;

namespace WeltaRia.WebCommon
{
	public class PKVendor : WELLERIAWebServicesCommonBinarySerialization
	{
        public const string HAS_CLIENT_DATABASE_SENTINEL_VALUE = "UsesClientDatabase";

		/// <summary>
		/// Stored binary data begins with this number and LoadBinarySerialization throws when it
		/// differs, so changing it makes previously written data unreadable.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;

        public int ID { get; set; }
		public string BackendName { get; set; }
		public byte VendorStatus { get; set; }

		public bool IsActive
		{
			get
			{
				return (this.VendorStatus == 1);
			}
		}

		public bool UsesClientDatabase
		{
			get
			{
				return IsActive && !String.IsNullOrEmpty(this.RemoteDatabaseName);
			}
		}

		public string RemoteDatabaseName { get; set; }
		
		/// <summary>
		/// Returns only a file name, not a path: with BackendName "Foo" it yields "FooClient.sdf"
		/// when directory\FooClient.sdf exists, and otherwise "FooClient.mdb" whether or not that
		/// file exists.
		/// </summary>
		public string GetLocalClientDatabaseFileName(string directory)
		{
			if (File.Exists(directory + @"\" + this.BackendName + @"Client.sdf"))
			{
				return this.BackendName + @"Client.sdf";
			}
			else
			{
				return this.BackendName + @"Client.mdb";
			}
		}

		#region XML Serialization
		public string GetSerialization()
		{
			// return an XML representation of this object.
			StringBuilder sbReturnValue = new StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			XmlWriter writer = XmlWriter.Create(sbReturnValue, settings);

			writer.WriteStartElement("PKVendor");

			writer.WriteStartElement("ID");
			writer.WriteString(this.ID.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("BackendName");
			writer.WriteString(this.BackendName);
			writer.WriteEndElement();

			writer.WriteStartElement("VendorStatus");
			writer.WriteString(this.VendorStatus.ToString());
			writer.WriteEndElement();

			// Omitted when null or empty; LoadSerialization then leaves RemoteDatabaseName at
			// whatever value it already holds instead of clearing it.
			if (!String.IsNullOrEmpty(this.RemoteDatabaseName))
			{
				writer.WriteStartElement("RemoteDatabaseName");
				writer.WriteString(this.RemoteDatabaseName);
				writer.WriteEndElement();
			}

			writer.WriteEndElement();


			writer.Flush();
			writer.Close();

			return sbReturnValue.ToString();
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument objDocument = new XmlDocument();
			objDocument.LoadXml(serialization);

			this.LoadSerialization(objDocument.DocumentElement);
		}

		public void LoadSerialization(XmlNode node)
		{
			// The ID, BackendName and VendorStatus elements must be present and parseable; a
			// missing one yields a null node and the InnerText access throws.
			XmlNode ID = node.SelectSingleNode("ID");
			this.ID = Int32.Parse(ID.InnerText);
			XmlNode BackendName = node.SelectSingleNode("BackendName");
			this.BackendName = BackendName.InnerText;
			XmlNode VendorStatus = node.SelectSingleNode("VendorStatus");
			this.VendorStatus = Byte.Parse(VendorStatus.InnerText);

			XmlNode tempNode = node.SelectSingleNode("RemoteDatabaseName");
			if (null != tempNode)
			{
				this.RemoteDatabaseName = tempNode.InnerText;
			}
		}
		#endregion

		#region binary serialization methods
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.WriteOptimized(this.ID);
			writer.Write(this.BackendName);
			writer.Write(this.VendorStatus);
            writer.Write(this.RemoteDatabaseName);
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			short binarySerializeVersion = reader.ReadOptimizedInt16();
			if (binarySerializeVersion != m_iBinarySerializeVersion)
			{
				throw new Exception(SerializationReader.GetVersionMismatchMessage());
			}

			this.ID = reader.ReadOptimizedInt32();
			this.BackendName = reader.ReadString();
			this.VendorStatus = reader.ReadByte();
            this.RemoteDatabaseName = reader.ReadString();
			// When CalledFromParent is true the reader is left open so the caller can keep reading
			// from it.
			if (!CalledFromParent) reader.Close();
		}
		#endregion
	}
}
