using System;
using System.Data.SqlTypes;
using System.Xml;
using System.Collections.Generic;
using System.Text;
using System.Globalization;
using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// This class represents a collection of SynchronizationTable objects,
	/// keyed by their table type.
	/// </summary>
	public class TableSynchronizationCollection : Dictionary<LocalSynchronizationTableType, SynchronizationTable>
    {
		#region SerializationName and Version
		public const string SerializationName = "TableSynchronizationCollection";
		public const int SerializationVersion = 1;
		#endregion

		#region Public Methods

        /// <summary>
        /// Add a table to synchronize to the collection.
        /// </summary>
        /// <param name="table">A SynchronizationTable object to synchronize.</param>
        /// <returns>Whether the table was added.</returns>
        public bool Add(SynchronizationTable table)
        {
            // Null tables and duplicate table types are rejected without throwing, unlike
            // Dictionary.Add, so the first table of a given type wins.
            if (table != null && this.ContainsKey(table.TableType) == false)
            {
                base.Add(table.TableType, table);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Remove a table to synchronize from the collection.
        /// </summary>
        /// <param name="table">A SynchronizationTable object to synchronize.</param>
        /// <returns>Whether the table was removed.</returns>
        public bool Remove(SynchronizationTable table)
        {
            if (table != null && this.ContainsKey(table.TableType))
            {
                return base.Remove(table.TableType);
            }
            return false;
        }
		#endregion

		#region XML Serialization

		/// <summary>
        /// Get the XML Serialization of a TableSynchronizationCollection object.
		/// </summary>
		/// <returns>A xml formatted string.</returns>
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			using (XmlWriter xmlWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
			{
				this.GetSerialization(xmlWriter);
				xmlWriter.Flush();
			}
			return sb.ToString();
		}

		/// <summary>
		/// Write the serialization of the TableSynchronizationCollection object to an XmlWriter.
		/// </summary>
		/// <param name="xmlWriter">XmlWriter to append the serialization to.</param>
		public void GetSerialization(XmlWriter xmlWriter)
		{
			// An empty collection writes nothing at all, not even an empty element. A reader must
			// accept the element's absence.
			if (this.Count == 0)
				return;

			IFormatProvider iFormatProvider = CultureInfo.InvariantCulture;

			xmlWriter.WriteStartElement(TableSynchronizationCollection.SerializationName);

            foreach (SynchronizationTable table in this.Values)
            {
            	if (table != null)
                {
                    table.GetSerialization(xmlWriter);
                }
            }
			xmlWriter.WriteEndElement();
		}

        
        /// <summary>
        /// Deserialize the object.
        /// </summary>
        /// <param name="xml">The serialization of the object.</param>
		public void LoadSerialization(string xml)
		{
			// Null or empty input leaves the collection unchanged rather than throwing.
			if (string.IsNullOrEmpty(xml))
				return;

			XmlDocument xmlDocument = new XmlDocument();
			xmlDocument.LoadXml(xml);

			this.LoadSerialization(xmlDocument.DocumentElement);
		}

		/// <summary>
		/// Loads the SynchronizationTable child elements of the node into the collection.
		/// </summary>
		/// <param name="rootNode">The node holding the serialization of the collection.</param>
		public void LoadSerialization(XmlNode rootNode)
		{
			if (rootNode == null)
				return;

			IFormatProvider iFormatProvider = CultureInfo.InvariantCulture;

			foreach (XmlNode node in rootNode.ChildNodes)
			{
				// Only elements named SynchronizationTable are read. Comments, whitespace and
				// other elements are skipped.
				if (node.NodeType == XmlNodeType.Element && node.Name == "SynchronizationTable")
				{
					SynchronizationTable table = new SynchronizationTable();
					table.LoadSerialization(node);
					// Add ignores a second element with the same TableType, so only the first
					// occurrence in the XML is kept.
					this.Add(table);
				}
			}
		}
		#endregion
	}


	#region PricingWorksheetSettings
	/// <summary>
	/// Contains Pricing Worksheet Settings I want to make
	/// available to multiple classes.  To start out they are 
	/// related to hiding columns on the pricing worksheet.
	/// </summary>
	public class PricingWorksheetSettings
	{
		public PricingWorksheetSettings(bool bUserMarkup)
		{
			// UseMarkup is fixed at construction. The Hide flags default to false, so every column
			// shows until a flag is set.
			UseMarkup = bUserMarkup;
		}
		public bool HideGeneralPricing { get; set; }
		public bool HidePricingPercent { get; set; }
		public bool HidePricingAmount { get; set; }
		public bool HideAdvancedPricingButton { get; set; }
		public bool HideGrossMarginMultiplier { get; set; }
		public bool HideHidePricingButton { get; set; }
		public bool HideApplyToAll { get; set; }
		public bool UseMarkup { get; private set; }
	}
	#endregion

	#region UserToTwoStepCompany
	public class UserToTwoStepCompany : WELLERIABinarySerialization
	{
		private const Int16 _binarySerializeVersion = 1;

		public Guid UserID { get; set; }
		public Guid TwoStepCompanyID { get; set; }
		public Boolean IsDefault { get; set; }
		public Decimal? TwoStepMarkupAmt { get; set; }
		public Decimal? TwoStepMarkupPct { get; set; }


		#region General create and load serialization members

		/// <summary>
		/// Get the XML Serialization as string
		/// </summary>
		/// <returns>a complete xml serialization for the object</returns>
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter Writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			IFormatProvider iFormatProvider = CultureInfo.InvariantCulture;

			Writer.WriteStartElement(nameof(UserToTwoStepCompany), null);

			Writer.WriteStartElement(nameof(UserID), null);
			Writer.WriteString(UserID.ToString());
			Writer.WriteEndElement();

			Writer.WriteStartElement(nameof(TwoStepCompanyID), null);
			Writer.WriteString(TwoStepCompanyID.ToString());
			Writer.WriteEndElement();

			Writer.WriteStartElement(nameof(IsDefault), null);
			// Boolean.ToString gives "True" or "False", which Boolean.Parse accepts on load.
			Writer.WriteString(IsDefault.ToString());
			Writer.WriteEndElement();

			Writer.WriteStartElement(nameof(TwoStepMarkupAmt), null);
			// Markups are written with the invariant culture so the default loader, which also
			// uses the invariant culture, reads them back regardless of machine locale.
			if (TwoStepMarkupAmt.HasValue) Writer.WriteString(TwoStepMarkupAmt.Value.ToString(iFormatProvider));
			Writer.WriteEndElement();

			Writer.WriteStartElement(nameof(TwoStepMarkupPct), null);
			if (TwoStepMarkupPct.HasValue) Writer.WriteString(TwoStepMarkupPct.Value.ToString(iFormatProvider));
			Writer.WriteEndElement();

			Writer.WriteEndElement();

			Writer.Flush();
			Writer.Close();

			return sb.ToString();
		}

		/// <summary>
		/// Loads the serialization.
		/// </summary>
		/// <param name="serialization">The serialization.</param>
		public void LoadSerialization(string serialization)
		{
			XmlDocument sXmlDoc = new XmlDocument();
			sXmlDoc.LoadXml(serialization);

			LoadSerialization(sXmlDoc.DocumentElement);
		}

		/// <summary>
		/// Loads the serialization.
		/// </summary>
		/// <param name="node">The node.</param>
		public void LoadSerialization(XmlNode node)
		{
			IFormatProvider iFormatProvider = CultureInfo.InvariantCulture;

			if (node.Attributes != null)
			{
				XmlNode xNode = node.Attributes.GetNamedItem("CultureInfo");
				if (xNode != null)
				{
					// Culture names are resolved with user overrides allowed (true), so a
					// CultureInfo attribute makes the markup values parse with that culture's
					// decimal separator instead of the invariant one that GetSerialization writes.
					iFormatProvider = new CultureInfo(xNode.Value, true);
				}
			}

			XmlNode childNode;
			childNode = node.SelectSingleNode("UserID");
			// Every child element is required. A missing one makes SelectSingleNode return null
			// and InnerText throw, and a malformed GUID or boolean makes Parse throw.
			this.UserID = Guid.Parse(childNode.InnerText);

			childNode = node.SelectSingleNode("TwoStepCompanyID");
			this.TwoStepCompanyID = Guid.Parse(childNode.InnerText);

			childNode = node.SelectSingleNode("IsDefault");
			this.IsDefault = Boolean.Parse(childNode.InnerText);

			childNode = node.SelectSingleNode("TwoStepMarkupAmt");
			// An empty element means the value was null when written. The property is then left
			// untouched, so a prior value survives the load.
			if (!String.IsNullOrEmpty(childNode.InnerText))
				this.TwoStepMarkupAmt = Decimal.Parse(childNode.InnerText, iFormatProvider);

			childNode = node.SelectSingleNode("TwoStepMarkupPct");
			if (!String.IsNullOrEmpty(childNode.InnerText))
				this.TwoStepMarkupPct = Decimal.Parse(childNode.InnerText, iFormatProvider);
		}

		#endregion

		#region Binary Serialization

		/// <summary>
		/// Faster then reflection and thus quicker
		/// for transfering this object between place
		/// and thins such as remoting
		/// </summary>
		/// <returns></returns>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(_binarySerializeVersion);

			writer.Write(this.UserID);
			writer.Write(this.TwoStepCompanyID);
			writer.Write(this.IsDefault);

			// A presence flag precedes each nullable value so the reader knows whether a decimal
			// follows; the flag and value order must match LoadBinarySerialization exactly.
			if (this.TwoStepMarkupAmt.HasValue)
			{
				writer.Write(true);
				writer.Write(this.TwoStepMarkupAmt.Value);
			}
			else
				writer.Write(false);

			if (this.TwoStepMarkupPct.HasValue)
			{
				writer.Write(true);
				writer.Write(this.TwoStepMarkupPct.Value);
			}
			else
				writer.Write(false);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		/// <summary>
		/// Load data from the reader
		/// </summary>
		/// <param name="reader"></param>
		/// <param name="CalledFromParent"></param>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// The version is written first by GetBinarySerialization. Any mismatch throws before a
			// field is read, so old and new payloads are never mixed.
			if (reader.ReadOptimizedInt16() != _binarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			this.UserID = reader.ReadGuid();
			this.TwoStepCompanyID = reader.ReadGuid();

			this.IsDefault = reader.ReadBoolean();

			// Each flag is read in the order it was written. A missing value leaves the property
			// as it was rather than setting it to null, so reusing an instance can keep a stale
			// markup.
			if (reader.ReadBoolean())
				this.TwoStepMarkupAmt = reader.ReadDecimal();
			if (reader.ReadBoolean())
				this.TwoStepMarkupPct = reader.ReadDecimal();

			// Only the outermost call closes the reader. A list loading its children passes true
			// so the shared stream stays open for the remaining items.
			if (!CalledFromParent) // if called from base wait till we're all done.
				reader.Close();
		}
		#endregion
	}
	#endregion

	#region UserToTwoStepCompanyList
	public class UserToTwoStepCompanyList : WELLERIABinarySerializationList<UserToTwoStepCompany>
	{
		private const Int16 _binarySerializeVersion = 1;
		private const Int32 SerializationVersion = 1;

		/// <summary>
		/// The list
		/// </summary>
		/// <param name="indexin"></param>
		/// <returns></returns>
		public new UserToTwoStepCompany this[Int32 indexin]
		{
			get
			{
				return base[indexin];
			}
			set
			{
				base[indexin] = value;
			}
		}

		/// <summary>
		/// Gets the two step company i ds for SQL.
		/// </summary>
		/// <returns></returns>
		public string GetTwoStepCompanyIDsForSQL(DataProviderType dataProviderType = DataProviderType.SqlServer)
		{
			var retVal = String.Empty;

			if (this.Count > 0)
			{
				List<string> guidList = new List<string>();
				foreach (var item in this)
				{
					// Each GUID is formatted for the given provider's SQL syntax. For example, two
					// items give "x,y" as a comma list for use in an IN clause. An empty list
					// yields an empty string, which callers must handle.
					guidList.Add(SQLHelper.GetGuidSyntax(dataProviderType, item.TwoStepCompanyID));
				}

				retVal = String.Join(",", guidList);
			}

			return retVal;
		}

		/// <summary>
		/// Determines whether the [contains] [the specified two step company id].
		/// </summary>
		/// <param name="companyId">The two step company id.</param>
		/// <returns>
		///   <c>true</c> if [contains] [the specified two step company id]; otherwise, <c>false</c>.
		/// </returns>
		public bool ContainsTwoStepCompany(Guid companyId)
		{
			// The Count check only short-circuits. Exists already returns false on an empty list.
			return (this.Count > 0 && this.Exists(x => x.TwoStepCompanyID == companyId));
		}

		#region General create and load serialization members

		/// <summary>
		/// Get an XML serialization.
		/// </summary>
		/// <returns>xml formatted serialization.</returns>
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter Writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			Writer.WriteStartElement(nameof(UserToTwoStepCompanyList));

			foreach (UserToTwoStepCompany item in this)
			{
				// Each item's XML is inserted with WriteRaw, so it is not escaped or checked by
				// this writer. It relies on the item producing a well-formed element.
				Writer.WriteRaw(item.GetSerialization());
			}
			Writer.WriteEndElement();

			Writer.Flush();
			Writer.Close();

			return sb.ToString();
		}

		/// <summary>
		/// Fills a XmlWriter with the custom serialization.
		/// Writes the member variables of the inherited members and
		/// saves the serialization information to the writer.
		/// </summary>
		/// <param name="Writer">The XmlWriter to fill with the Serialization information</param>
		public void GetSerialization(XmlWriter Writer)
		{
			Writer.WriteStartElement(nameof(UserToTwoStepCompanyList));

			foreach (var item in this)
			{
				Writer.WriteRaw(item.GetSerialization());
			}

			Writer.WriteEndElement();
		}

		/// <summary>
		/// Load the serialization into the object.
		/// </summary>
		/// <param name="sXML">Serialization.</param>
		public void LoadSerialization(string sXML)
		{
			var sXmlDoc = new XmlDocument();
			sXmlDoc.LoadXml(sXML);

			LoadSerialization(sXmlDoc.DocumentElement);
		}

		/// <summary>
		/// Load serialization from a node.
		/// </summary>
		/// <param name="rootNode"></param>
		public void LoadSerialization(XmlNode rootNode)
		{
			// Every child node is treated as a record, including whitespace or comment nodes.
			// Those lack the required elements and make the record loader throw. Records are
			// appended to existing contents, not replacing them.
			foreach (XmlNode cn in rootNode.ChildNodes)
			{
				var record = new UserToTwoStepCompany();
				record.LoadSerialization(cn);
				Add(record);
			}
		}
		#endregion

		#region Binary Serialization

		/// <summary>
		/// Returns the binary serialize version.
		/// </summary>
		/// <value>
		/// The binary serialize version.
		/// </value>
		protected override Int16 BinarySerializeVersion
		{
			get { return _binarySerializeVersion; }
		}

		/// <summary>
		/// Gets the type of the child object.
		/// </summary>
		/// <value>
		/// The type of the child object.
		/// </value>
		protected override Type ChildObjectType
		{
			get { return typeof(UserToTwoStepCompany); }
		}
		#endregion
	}
	#endregion

	#region ProductBuilderRecord
	public class ProductBuilderRecord : WELLERIABinarySerialization
	{
		#region SerializationName Version
		// Version set correctly
		private const Int16 _binarySerializeVersion = 1;
		private const Int32 SerializationVersion = 1;
		#endregion

		#region Public Fields
		public String SKUIdentifier;
		public String Description;
		public Guid LineItemMasterID;
		public Double? CustomerPrice;
		public Guid QuoteID;
		#endregion

		#region Public Constructors
		public ProductBuilderRecord()
		{
			// Strings start empty rather than null so the optimized string writes and XML writes
			// see a value by default.
			this.SKUIdentifier = String.Empty;
			this.Description = String.Empty;
			this.LineItemMasterID = Guid.Empty;
			this.CustomerPrice = null;
			this.QuoteID = Guid.Empty;
		}

		public ProductBuilderRecord(String SKUIdentifier, String Description, Guid LineItemMasterID, Double? CustomerPrice, Guid QuoteID)
		{
			this.SKUIdentifier = SKUIdentifier;
			this.Description = Description;
			this.LineItemMasterID = LineItemMasterID;
			this.CustomerPrice = CustomerPrice;
			this.QuoteID = QuoteID;
		}
		#endregion

		#region Binary Serialization

		/// <summary>
		/// Faster then reflection and thus quicker
		/// for transfering this object between place
		/// and thins such as remoting
		/// </summary>
		/// <returns></returns>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(_binarySerializeVersion);

			writer.WriteOptimized(this.SKUIdentifier);
			writer.WriteOptimized(this.Description);
			writer.Write(this.LineItemMasterID);
			if (this.CustomerPrice.HasValue)
			{
				writer.Write(true);
				writer.Write(this.CustomerPrice.Value);
			}
			else
				writer.Write(false);
			writer.Write(this.QuoteID);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		/// <summary>
		/// Load data from the reader
		/// </summary>
		/// <param name="reader"></param>
		/// <param name="CalledFromParent"></param>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// The version check runs before any field is read, so the field order below is tied to
			// version 1.
			if (reader.ReadOptimizedInt16() != _binarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			this.SKUIdentifier = reader.ReadOptimizedString();
			this.Description = reader.ReadOptimizedString();
			this.LineItemMasterID = reader.ReadGuid();
			// When the flag is false, CustomerPrice is left unchanged rather than cleared.
			if (reader.ReadBoolean())
				this.CustomerPrice = reader.ReadDouble();
			this.QuoteID = reader.ReadGuid();

			if (!CalledFromParent) // if called from base wait till we're all done.
				reader.Close();
		}
		#endregion

		#region General create and load serialization members

		/// <summary>
		/// Get an XML serialization.
		/// </summary>
		/// <returns>xml formatted serialization.</returns>
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter Writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			IFormatProvider iFormatProvider = CultureInfo.InvariantCulture;

			Writer.WriteStartElement(nameof(ProductBuilderRecord), null);
			
			Writer.WriteStartElement(nameof(SKUIdentifier), null);
			Writer.WriteString(SKUIdentifier);
			Writer.WriteEndElement();
			
			Writer.WriteStartElement(nameof(Description), null);
			Writer.WriteString(Description);
			Writer.WriteEndElement();
			
			Writer.WriteStartElement(nameof(LineItemMasterID), null);
			Writer.WriteString(LineItemMasterID.ToString());
			Writer.WriteEndElement();
			
			Writer.WriteStartElement(nameof(CustomerPrice), null);
			if (CustomerPrice.HasValue) Writer.WriteString(CustomerPrice.Value.ToString(iFormatProvider));
			Writer.WriteEndElement();
			
			Writer.WriteStartElement(nameof(QuoteID), null);
			Writer.WriteString(QuoteID.ToString());
			Writer.WriteEndElement();

			Writer.WriteEndElement();

			Writer.Flush();
			Writer.Close();

			return sb.ToString();
		}

		/// <summary>
		/// Load the serialization into the object.
		/// </summary>
		/// <param name="serialization"></param>
		public void LoadSerialization(string serialization)
		{
			XmlDocument sXmlDoc = new XmlDocument();
			sXmlDoc.LoadXml(serialization);

			LoadSerialization(sXmlDoc.DocumentElement);
		}

		public void LoadSerialization(XmlNode node)
		{
			IFormatProvider iFormatProvider = CultureInfo.InvariantCulture;

			if (node.Attributes != null)
			{
				XmlNode xNode = node.Attributes.GetNamedItem("CultureInfo");
				if (xNode != null)
				{
					// Same as the other loader: the CultureInfo attribute switches CustomerPrice
					// parsing from invariant to the named culture, using its user overrides.
					iFormatProvider = new CultureInfo(xNode.Value, true);
				}
			}

			XmlNode childNode;
			childNode = node.SelectSingleNode("SKUIdentifier");
			// A missing element throws here and on every later required field. Empty text is kept
			// as an empty string.
			this.SKUIdentifier = childNode.InnerText;

			childNode = node.SelectSingleNode("Description");
			this.Description = childNode.InnerText;

			childNode = node.SelectSingleNode("LineItemMasterID");
			this.LineItemMasterID = Guid.Parse(childNode.InnerText);

			childNode = node.SelectSingleNode("CustomerPrice");
			// An empty CustomerPrice element stands for null, matching GetSerialization, which
			// writes the element with no text when there is no value.
			if (!String.IsNullOrEmpty(childNode.InnerText))
				this.CustomerPrice = Double.Parse(childNode.InnerText, iFormatProvider);

			childNode = node.SelectSingleNode("QuoteID");
			this.QuoteID = Guid.Parse(childNode.InnerText);
		}
		#endregion
	}
	#endregion

	#region ProductBuilderRecordList
	public class ProductBuilderRecordList : WELLERIABinarySerializationList<ProductBuilderRecord>
	{
		#region Private Fields
		// Version set correctly
		private const Int16 _binarySerializeVersion = 1;
		private const Int32 SerializationVersion = 1;
		#endregion

		#region Properties
		protected override Int16 BinarySerializeVersion
		{
			get { return _binarySerializeVersion; }
		}
		protected override Type ChildObjectType
		{
			get { return typeof(ProductBuilderRecord); }
		}
		#endregion

		#region General create and load serialization members

		/// <summary>
		/// Get an XML serialization.
		/// </summary>
		/// <returns>xml formatted serialization.</returns>
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter Writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			Writer.WriteStartElement(nameof(ProductBuilderRecordList));

			foreach (ProductBuilderRecord item in this)
			{
				Writer.WriteRaw(item.GetSerialization());
			}
			Writer.WriteEndElement();

			Writer.Flush();
			Writer.Close();

			return sb.ToString();
		}

		/// <summary>
		/// Fills a XmlWriter with the custom serialization.
		/// Writes the member variables of the inherited members and
		/// saves the serialization information to the writer.
		/// </summary>
		/// <param name="Writer">The XmlWriter to fill with the Serialization information</param>
		public void GetSerialization(XmlWriter Writer)
		{
			Writer.WriteStartElement(nameof(ProductBuilderRecordList));

			foreach (ProductBuilderRecord item in this)
			{
				Writer.WriteRaw(item.GetSerialization());
			}

			Writer.WriteEndElement();
		}

		/// <summary>
		/// Load the serialization into the object.
		/// </summary>
		/// <param name="sXML"></param>
		public void LoadSerialization(string sXML)
		{
			XmlDocument sXmlDoc = new XmlDocument();
			sXmlDoc.LoadXml(sXML);

			LoadSerialization(sXmlDoc.DocumentElement);
		}

		/// <summary>
		/// Load serialization into the object.
		/// </summary>
		/// <param name="rootNode">This has to be the parent node representing the object.</param>
		public void LoadSerialization(XmlNode rootNode)
		{
			// As in the other list, every child node is parsed as a record and appended.
			// Non-element nodes throw inside the record loader.
			foreach (XmlNode cn in rootNode.ChildNodes)
			{
				var child = new ProductBuilderRecord();
				child.LoadSerialization(cn);
				this.Add(child);
			}
		}
		#endregion

	}
	#endregion
}
