using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.IO;

namespace WeltaRia.WebCommon
{
	public class PKVendorList : WELLERIAWebServicesCommonBinarySerializationList<PKVendor>
	{
		// this is its own changestamp for this class.
		// the PredigmPlusImport program will know if the 
		// serialized format has changed, but we won't know
		// unless we embed our own value.
		// the ONLY time we should change this value is when
		// we change this serialization scheme.
		private const short m_iBinarySerializeVersion = 1;
		protected override short BinarySerializeVersion
		{
			get
			{
				return m_iBinarySerializeVersion;
			}
		}

		protected override Type ChildObjectType
		{
			get
			{
				return typeof(PKVendor);
			}
		}

		public PKVendorList() { }
		public PKVendorList(int capacity) : base(capacity) { }
		public PKVendorList(IEnumerable<PKVendor> collection) : base(collection) { }


		public bool ContainsFileName(string fileName)
		{
			bool hasFileName = false;
			foreach (PKVendor objVendor in this)
			{
				// The match ignores case and tries both the "Client.sdf" and "Client.mdb" suffixes
				// on each BackendName, so "acmeclient.MDB" matches a vendor named "Acme".
				if ((objVendor.BackendName + @"Client.sdf").ToUpper() == fileName.ToUpper() ||
					(objVendor.BackendName + @"Client.mdb").ToUpper() == fileName.ToUpper())
				{
					hasFileName = true;
					break;
				}
			}
			return hasFileName;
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

			writer.WriteStartElement("PKVendorList");
			foreach (PKVendor objVendor in this)
			{
				// Each vendor's XML is inserted raw, so it must already be well formed and is not
				// escaped again.
				writer.WriteRaw(objVendor.GetSerialization());
			}
			writer.WriteEndElement();

			writer.Flush();
			writer.Close();

			return sbReturnValue.ToString();
		}

		public void LoadSerialization(string sXML)
		{
			XmlDocument objDocument = new XmlDocument();
			objDocument.LoadXml(sXML);

			XmlNode objNode = objDocument.DocumentElement;
			// Only element children become vendors; whitespace and comment nodes are skipped, and
			// the vendors are added to whatever the list already holds.
			foreach (XmlNode objChild in objNode.ChildNodes)
			{
				if (objChild.NodeType == XmlNodeType.Element)
				{
					PKVendor objPKVendor = new PKVendor();
					objPKVendor.LoadSerialization(objChild);
					base.Add(objPKVendor);
				}
			}
		}
		#endregion
	}
}
