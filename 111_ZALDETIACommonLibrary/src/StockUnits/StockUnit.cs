using System;
using System.Linq;
using System.Text;
using System.Xml;
using System.Xml.Serialization;


using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary.StockUnits
{
	public class StockUnit
	{
		public const int DESCRIPTION_MAX_LENGTH = 512;

		public int SKUID { get; set; }
		public Guid MigrationID { get; set; }
		public string SKUNumber { get; set; }
		public Guid ClientID { get; set; }
		public int StockUnitLevel { get; set; }
		public int ConfiguratorType { get; set; }
		public StockUnitConfiguratorTypes ConfiguratorTypeEnumerated { get { return (StockUnitConfiguratorTypes)ConfiguratorType; } set { ConfiguratorType = (int)value; } }
		public int BrandID { get; set; }
		public string Token { get; set; }
		public string OriginalDescription { get; set; }
		public string OverrideDescription { get; set; }

		/// <summary>
		/// Binary representation (when unzipped) of the full serialized unit config.  Compressed
		/// to be more space efficient in the DB, and a BIT more efficient on the network.
		/// </summary>
		public byte[] UnitConfigurationComp { get; set; }
		/// <summary>
		/// Text representation of serialized UnitConfiguration.  Encapsulates tedious uncompression
		/// and compression during R/W to the DLL.
		/// </summary>
		public string UnitConfiguration
		{
			// With no compressed bytes this returns an empty string rather than null.
			get
			{
				string configuration = string.Empty;
				if (UnitConfigurationComp != null)
					configuration = Zip.UnZipData(UnitConfigurationComp);
				return configuration;
			}
			set
			{
				// Null or whitespace-only text leaves the existing compressed bytes in place; it
				// never clears them.
				if (value != null && value.Trim().Length > 0)
				{
					this.UnitConfigurationComp = Zip.ZipData(value);
				}
			}
		}
		public string UnitConfigHashCode { get; set; }
		public int UnitConfigHashCodeCheckDigit { get; set; }
		public string Notes { get; set; }
		public string ReferenceDrawing { get; set; }
		public DateTime LastModified { get; set; }
		public DateTime EffectiveFrom { get; set; }
		public DateTime EffectiveTo { get; set; }
		public int LineNumber { get; set; }
		public int Version { get; set; }
		public StockUnitStatuses Status { get; set; }
		public string IntegrationID { get; set; }

		//Configurator-specific flags for object availability.
		public bool HideInSKUManagement { get; set; }
		public bool HideInSKUConfigurator { get; set; }

		public StockUnit()
		{
			this.Status = StockUnitStatuses.Active;
			this.HideInSKUManagement = false;
			this.HideInSKUConfigurator = false;
		}

		public object Clone()
		{
			StockUnit su = new StockUnit();
			su.SKUID = this.SKUID;
			su.MigrationID = this.MigrationID;
			su.SKUNumber = this.SKUNumber;
			su.ClientID = this.ClientID;
			su.StockUnitLevel = this.StockUnitLevel;
			su.ConfiguratorType = this.ConfiguratorType;
			su.BrandID = this.BrandID;
			su.Token = this.Token;
			su.OriginalDescription = this.OriginalDescription;
			su.OverrideDescription = this.OverrideDescription;
			// The compressed byte array is shared with the copy, not duplicated, so editing its
			// contents changes both units.
			su.UnitConfigurationComp = this.UnitConfigurationComp;
			su.UnitConfigHashCode = this.UnitConfigHashCode;
			su.UnitConfigHashCodeCheckDigit = this.UnitConfigHashCodeCheckDigit;
			su.Notes = this.Notes;
			su.ReferenceDrawing = this.ReferenceDrawing;
			su.LastModified = this.LastModified;
			su.EffectiveFrom = this.EffectiveFrom;
			su.EffectiveTo = this.EffectiveTo;
			su.LineNumber = this.LineNumber;
			su.Version = this.Version;
			su.Status = this.Status;
			su.IntegrationID = this.IntegrationID;

			su.HideInSKUManagement = this.HideInSKUManagement;
			su.HideInSKUConfigurator = this.HideInSKUConfigurator;

			return su;
		}// end of Clone()

		public override string ToString()
		{
			return this.SKUNumber;
		}

		/// <summary>
		/// Serialize out the class settings using Xml serialization.
		/// Optimized for network.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder sbSerialization = new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(sbSerialization, XmlSettingHelper.GetSettings());

			GetSerialization(myXmlTextWriter);

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();

			return sbSerialization.ToString();
		}// end of GetSerialization()

		public void GetSerialization(XmlWriter myXmlTextWriter)
		{
			// Element order and content are kept fixed because this output is stored with the unit
			// configuration and must match the plugin's type checksum.
			myXmlTextWriter.WriteStartElement("StockUnit");

			//Sort these the same as they come out of the serializer.
			//And try NOT to use any serializer methods that would add attributes (i.e. xsi:type=blah)...this gets stored
			//as a part of the unit configuration....so it has to be consistent with the type checksum from the plugin.

			//These first few may be shifted to additional SU column data in the future...
			myXmlTextWriter.WriteElementString("BrandID", BrandID.ToString());
			myXmlTextWriter.WriteElementString("ClientID", ClientID.ToString());
			myXmlTextWriter.WriteElementString("ConfiguratorType", ConfiguratorType.ToString());
			// Dates are written as ToBinary numbers so the round trip through FromBinary keeps the
			// exact ticks and kind.
			myXmlTextWriter.WriteElementString("EffectiveFrom", EffectiveFrom.ToBinary().ToString());
			myXmlTextWriter.WriteElementString("EffectiveTo", EffectiveTo.ToBinary().ToString());
			// Booleans are written as 0 or 1 and read back with int.Parse, so "true" or "false"
			// text would fail to load.
			myXmlTextWriter.WriteElementString("HideInSKUConfigurator", Convert.ToInt32(HideInSKUConfigurator).ToString());
			myXmlTextWriter.WriteElementString("HideInSKUManagement", Convert.ToInt32(HideInSKUManagement).ToString());
			// Null strings get no element at all, so on load those properties keep whatever value
			// they already had.
			myXmlTextWriter.WriteElementStringIfNotNull("IntegrationID", IntegrationID);
			myXmlTextWriter.WriteElementString("LastModified", LastModified.ToBinary().ToString());
			myXmlTextWriter.WriteElementString("LineNumber", LineNumber.ToString());
			myXmlTextWriter.WriteElementString("MigrationID", MigrationID.ToString());
			myXmlTextWriter.WriteElementStringIfNotNull("Notes", Notes);
			myXmlTextWriter.WriteElementStringIfNotNull("OriginalDescription", OriginalDescription);
			myXmlTextWriter.WriteElementStringIfNotNull("OverrideDescription", OverrideDescription);
			myXmlTextWriter.WriteElementStringIfNotNull("ReferenceDrawing", ReferenceDrawing);
			myXmlTextWriter.WriteElementString("SKUID", SKUID.ToString());
			myXmlTextWriter.WriteElementStringIfNotNull("SKUNumber", SKUNumber);
			myXmlTextWriter.WriteElementString("Status", Convert.ToInt32(Status).ToString());
			myXmlTextWriter.WriteElementString("StockUnitLevel", StockUnitLevel.ToString());
			myXmlTextWriter.WriteElementStringIfNotNull("Token", Token);
			myXmlTextWriter.WriteElementStringIfNotNull("UnitConfigHashCode", UnitConfigHashCode);
			myXmlTextWriter.WriteElementString("UnitConfigHashCodeCheckDigit", UnitConfigHashCodeCheckDigit.ToString());
			myXmlTextWriter.WriteElementString("Version", Version.ToString());

			//Make sure the length of this data is not 0, or we generated invalid base64 later upon unpacking serialization
			// and it would be useless to show we were writing an element since there is no inner text.
			if (UnitConfigurationComp != null && UnitConfigurationComp.Length > 0)
			{
				myXmlTextWriter.WriteStartElement("UnitConfigurationComp");
				myXmlTextWriter.WriteBase64(UnitConfigurationComp, 0, UnitConfigurationComp.GetLength(0));
				myXmlTextWriter.WriteEndElement();  // closing tag: "UnitConfigurationComp" - is base64
			}

			myXmlTextWriter.WriteEndElement();  // closing tag: "StockUnit"
		}// end of GetSerialization( XmlWriter myXmlTextWriter )

		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			// No resolver is set, so external entities and DTDs referenced by the input are not
			// fetched.
			doc.XmlResolver = null;
			doc.LoadXml(serialization);

			this.LoadSerialization(doc.DocumentElement);
		}// end of LoadSerialization( string serialization )

		public void LoadSerialization(XmlNode node)
		{
			// Elements are matched by name rather than position, so order on load does not matter
			// and unknown elements are skipped.
			foreach (XmlNode nodeChild in node.ChildNodes)
			{
				if (nodeChild.NodeType == XmlNodeType.Element)
				{
					switch (nodeChild.Name)
					{
						case "BrandID":
							this.BrandID = int.Parse(nodeChild.InnerText);
							break;
						case "ClientID":
							this.ClientID = new Guid(nodeChild.InnerText);
							break;
						case "ConfiguratorType":
							this.ConfiguratorType = int.Parse(nodeChild.InnerText);
							break;
						case "EffectiveFrom":
							this.EffectiveFrom = DateTime.FromBinary(long.Parse(nodeChild.InnerText));
							break;
						case "EffectiveTo":
							this.EffectiveTo = DateTime.FromBinary(long.Parse(nodeChild.InnerText));
							break;
						case "HideInSKUConfigurator":
							this.HideInSKUConfigurator = Convert.ToBoolean(int.Parse(nodeChild.InnerText));
							break;
						case "HideInSKUManagement":
							this.HideInSKUManagement = Convert.ToBoolean(int.Parse(nodeChild.InnerText));
							break;
						case "IntegrationID":
							this.IntegrationID = nodeChild.InnerText;
							break;
						case "LastModified":
							this.LastModified = DateTime.FromBinary(long.Parse(nodeChild.InnerText));
							break;
						case "LineNumber":
							this.LineNumber = int.Parse(nodeChild.InnerText);
							break;
						case "MigrationID":
							this.MigrationID = new Guid(nodeChild.InnerText);
							break;
						case "Notes":
							this.Notes = nodeChild.InnerText;
							break;
						case "OriginalDescription":
							this.OriginalDescription = nodeChild.InnerText;
							break;
						case "OverrideDescription":
							this.OverrideDescription = nodeChild.InnerText;
							break;
						case "ReferenceDrawing":
							this.ReferenceDrawing = nodeChild.InnerText;
							break;
						case "SKUID":
							this.SKUID = int.Parse(nodeChild.InnerText);
							break;
						case "SKUNumber":
							this.SKUNumber = nodeChild.InnerText;
							break;
						case "Status":
							// The parsed int is cut to a byte before the cast, so values above 255
							// wrap; 257 loads as 1.
							this.Status = (StockUnitStatuses)(byte)int.Parse(nodeChild.InnerText);
							break;
						case "StockUnitLevel":
							this.StockUnitLevel = int.Parse(nodeChild.InnerText);
							break;
						case "Token":
							this.Token = nodeChild.InnerText;
							break;
						case "UnitConfigHashCode":
							this.UnitConfigHashCode = nodeChild.InnerText;
							break;
						case "UnitConfigHashCodeCheckDigit":
							this.UnitConfigHashCodeCheckDigit = int.Parse(nodeChild.InnerText);
							break;
						case "Version":
							this.Version = int.Parse(nodeChild.InnerText);
							break;
						case "UnitConfigurationComp":
							//Make sure we have real data other that 0 char base64 string.
							if (nodeChild.InnerText.Length > 0)
								this.UnitConfigurationComp = Convert.FromBase64String(nodeChild.InnerText);
							break;

						default:
							break;
					}
				}
			}// end of foreach( XmlNode nodeChild in node.ChildNodes )
		}// end of LoadSerialization( XmlNode node )
	}// end of class StockUnit       
}
