/*
 * Carries a stock unit's ID, number, override description, version, brand and line number, and
 * round-trips them through two formats: XML, where XmlUtilities writes each field as a named node
 * and reads it back with a fallback value, and a versioned binary record via the base
 * serialization class. GetSerialization wraps WriteSerialization in a "StockUnit" element and
 * returns the text, and LoadSerialization reads a node shaped like that output. Each format's
 * write and read methods must list the same fields.
 */
using System;
using System.Xml;
using System.Text;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.StockUnits
{
	[Serializable]
	public class StockUnitDescription : WELLERIABinarySerialization
	{
		private const short m_iBinarySerializeVersion = 1;

		public int SKUID { get; set; }
		public string SKUNumber { get; set; }
		public string OverrideDescription { get; set; }
		public int Version { get; set; }
		public int BrandID { get; set; }
		public int LineNumber { get; set; }
		public string BrandName { get; set; }
		public string IntegrationID { get; set; }

		/// <summary>
		/// These defaults match the fallbacks LoadSerialization passes: 0 for SKUID and Version, -1
		/// for BrandID and LineNumber, empty strings, and null for OverrideDescription.
		/// </summary>
		public StockUnitDescription()
		{
			SKUID = 0;
			SKUNumber = string.Empty;
			Version = 0;
			OverrideDescription = null;
			BrandID = -1;
			LineNumber = -1;
			BrandName = string.Empty;
			IntegrationID = string.Empty;
		}

		/// <summary>
		/// Constructor used when you want to build one from specified information.
		/// </summary>
		public StockUnitDescription(int SKUID, string SKUNumber) : this()
		{
			this.SKUID = SKUID;
			this.SKUNumber = SKUNumber;
		}

		/// <summary>
		/// Serialize out the storage settings using Xml serialization.
		/// </summary>
		public virtual string GetSerialization()
		{
			StringBuilder sbSerialization = new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(sbSerialization, XmlSettingHelper.GetSettings());

			// The element name is fixed here; callers embedding this in a larger document can call
			// WriteSerialization with another name.
			WriteSerialization("StockUnit", myXmlTextWriter);

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();

			return sbSerialization.ToString();
		}

		public virtual void WriteSerialization(string ElementName, XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement(ElementName);

			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "SKUID", SKUID);
			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "Version", Version);
			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "SKUNumber", SKUNumber);
			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "OverrideDescription", OverrideDescription, true);
			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "BrandID", BrandID);
			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "LineNumber", LineNumber);
			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "BrandName", BrandName, true);
			XmlUtilities.WriteNodeValueAttr(myXmlTextWriter, "IntegrationID", IntegrationID);

			myXmlTextWriter.WriteEndElement();
		}

		public virtual void LoadSerialization(XmlNode rootNode)
		{
			SKUID = Convert.ToInt32(XmlUtilities.GetValueAttrValue(rootNode, "SKUID", 0));
			Version = Convert.ToInt32(XmlUtilities.GetValueAttrValue(rootNode, "Version", 0));
			SKUNumber = XmlUtilities.GetValueAttrValue(rootNode, "SKUNumber", string.Empty);
			// The cast picks the string overload, so the fallback passed is a null string rather
			// than an empty one.
			OverrideDescription = XmlUtilities.GetValueAttrValue(rootNode, "OverrideDescription", (string)null);
			BrandID = XmlUtilities.GetValueAttrValue(rootNode, "BrandID", -1);
			LineNumber = XmlUtilities.GetValueAttrValue(rootNode, "LineNumber", -1);
			BrandName = XmlUtilities.GetValueAttrValue(rootNode, "BrandName", string.Empty);
			IntegrationID = XmlUtilities.GetValueAttrValue(rootNode, "IntegrationID", string.Empty);
		}

		/// <summary>
		/// Field order here, SKUID, Version, SKUNumber, OverrideDescription, BrandID, LineNumber,
		/// BrandName, IntegrationID, is the order LoadBinarySerialization reads back; both change
		/// together, along with m_iBinarySerializeVersion.
		/// </summary>
		protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);

			writer.Write(SKUID);
			writer.Write(Version);
			writer.Write(SKUNumber);
			writer.Write(OverrideDescription);
			writer.Write(BrandID);
			writer.Write(LineNumber);
			writer.Write(BrandName);
			writer.Write(IntegrationID);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
		{
			// A record with another version number throws before any field is read, so the object
			// keeps its current values.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception("Version mismatch - verify that client & server have same DLL versions");

			this.SKUID = reader.ReadInt32();
			this.Version = reader.ReadInt32();
			this.SKUNumber = reader.ReadString();
			this.OverrideDescription = reader.ReadString();
			this.BrandID = reader.ReadInt32();
			this.LineNumber = reader.ReadInt32();
			this.BrandName = reader.ReadString();
			this.IntegrationID = reader.ReadString();

			if (!CalledFromParent)
				reader.Close();
		}

		public override string ToString()
		{
			// Returns an empty string instead of null when no SKU number is set.
			if (this.SKUNumber == null)
				return "";
			else
				return this.SKUNumber;
		}
	}// end of class StockUnitDescription    
}
