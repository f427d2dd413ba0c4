/*
 * Holds a flattened purchase-order summary and moves it between two formats. One is an XML string
 * built by GetSerialization and parsed back by LoadSerialization; the other is a versioned binary
 * stream handled by the GetBinarySerialization and LoadBinarySerialization overrides of the base
 * class's binary hooks. Both loaders assign through the public properties, so the side effect of
 * ShippingCost's setter applies on every load. Each writer must keep the same field set as its
 * reader, and the binary pair must also keep the same order. Neither format carries
 * VendorShipment, AwaitingAcceptance, VendorID or the three branch auto-properties.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Purchasing
{
	#region Data-object model information notes (do not remove)
	/// arguments: namespace="Paradigm.CommonLibrary.Purchasing", objName="POLimitedInfo", viewName="vwPOSearchView"
	#endregion
	public class POLimitedInfo : WELLERIABinarySerialization
	{
		#region private variables
		private string sPONumber;
		private string sVendor;
		private string sBranch;
		private string sShippingMethod;
		private DateTime dtExpectedDate;
		private double fShippingCost;
		/// <summary>
		/// Starts true and is cleared by the ShippingCost setter. Nothing shown sets it back, so
		/// after any load that assigns ShippingCost, including every binary load,
		/// ShippingCostIsNull reads false even when the cost is 0.
		/// </summary>
		private bool bShippingCostIsNull = true;
		private PurchaseOrderStatus eStatus;
		private DateTime dtPurchaseDate;
		private string sSONumber;
		private string m_sClientName;
		private string m_sClientNumber;
		private string m_sPOComment;
		private DateTime m_dtHoldDate;
		private int iID;
		private string sFOBName;
		private bool bIsStock;
		private PurchaseOrderType ePurchaseOrderType;
		private string m_sComment;
		/// <summary>
		/// Nullable so that an unknown state stays apart from false. GetSerialization omits the
		/// IsSent element while this is null, and the binary format uses a nullable write and read
		/// pair to keep the null.
		/// </summary>
		private bool? m_IsSent;
		private POFaxEmailMethods m_ePOMethod;
		/// <summary>
		/// Starts as an empty string rather than null, unlike most other string fields here.
		/// </summary>
		private string m_sVendorInvoiceNumber = "";
		private bool m_AwaitingAcceptance;
		private int m_iVendorID;
		private string m_sVendorShipment;

		#endregion

		#region constructors
		/// <summary>
		/// Sets the defaults a fresh instance relies on. String fields not set here or in their
		/// declarations, such as PONumber and Vendor, start as null, and the DateTime fields start
		/// at DateTime.MinValue.
		/// </summary>
		public POLimitedInfo()
		{
			this.iID = 0;
			this.sSONumber = string.Empty;
			m_ePOMethod = POFaxEmailMethods.None;
			m_sVendorShipment = string.Empty;
			m_iVendorID = 0;
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Builds one POSearchView element with a child element per field and returns it as a
		/// string. LoadSerialization finds children by name, so the order here matters only to
		/// readers of the text.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			// The writer targets the StringBuilder, so nothing reaches sb until the writer is
			// flushed and closed at the end.
			XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
			writer.WriteStartElement("POSearchView");
			writer.WriteStartElement("Branch");
			writer.WriteString(this.Branch);
			writer.WriteEndElement();
			writer.WriteStartElement("ClientName");
			writer.WriteString(this.ClientName);
			writer.WriteEndElement();
			writer.WriteStartElement("ClientNumber");
			writer.WriteString(this.ClientNumber);
			writer.WriteEndElement();
			writer.WriteStartElement("ExpectedDate");
			// Dates and the shipping cost use the invariant culture on both the write and the read
			// side. A cost such as 12.5 is therefore written with a dot whatever the current
			// culture, and parses back the same.
			writer.WriteString(this.ExpectedDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
			writer.WriteEndElement();
			writer.WriteStartElement("FreeOnBoard");
			writer.WriteString(this.FOBName);
			writer.WriteEndElement();
			writer.WriteStartElement("HoldDate");
			writer.WriteString(this.HoldDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
			writer.WriteEndElement();
			writer.WriteStartElement("POID");
			writer.WriteString(this.ID.ToString());
			writer.WriteEndElement();
			writer.WriteStartElement("IsStock");
			writer.WriteString(this.IsStock.ToString());
			writer.WriteEndElement();
			writer.WriteStartElement("Type");
			writer.WriteString(this.Type.ToString());
			writer.WriteEndElement();
			writer.WriteStartElement("POComment");
			writer.WriteString(this.POComment);
			writer.WriteEndElement();
			writer.WriteStartElement("PONumber");
			writer.WriteString(this.PONumber);
			writer.WriteEndElement();
			writer.WriteStartElement("PurchaseDate");
			writer.WriteString(this.PurchaseDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
			writer.WriteEndElement();
			writer.WriteStartElement("ShippingCost");
			writer.WriteString(this.ShippingCost.ToString(System.Globalization.CultureInfo.InvariantCulture));
			writer.WriteEndElement();
			writer.WriteStartElement("SONumber");
			writer.WriteString(this.SONumber);
			writer.WriteEndElement();
			writer.WriteStartElement("Status");
			writer.WriteString(this.Status.ToString());
			writer.WriteEndElement();
			writer.WriteStartElement("Vendor");
			writer.WriteString(this.Vendor);
			writer.WriteEndElement();
			writer.WriteStartElement("VendorInvoiceNumber");
			writer.WriteString(this.VendorInvoiceNumber);
			writer.WriteEndElement();
			writer.WriteStartElement("ViewComment");
			writer.WriteString(this.ViewComment);
			writer.WriteEndElement();
			// IsSent is written only when it has a value. Reading a document without the element
			// leaves IsSent untouched, which is null on a fresh instance.
			if (this.IsSent != null)
			{
				writer.WriteStartElement("IsSent");
				writer.WriteString(this.IsSent.ToString());
				writer.WriteEndElement();
			}
			writer.WriteStartElement("POMethod");
			// Written as the enum's number so LoadSerialization can parse it with Convert.ToInt32.
			writer.WriteString(((int)this.POMethod).ToString());
			writer.WriteEndElement();
			// Confirmed is written only when true, so to the loader false and a missing element
			// look the same.
			if (this.Confirmed)
			{
				writer.WriteStartElement("Confirmed");
				writer.WriteString(this.Confirmed.ToString());
				writer.WriteEndElement();
			}
			writer.WriteEndElement();
			// Flush then Close push buffered output into the StringBuilder; reading sb before this
			// would give partial or empty XML.
			writer.Flush();
			writer.Close();
			return sb.ToString();
		}

		/// <summary>
		/// Parses the text and hands the root element to the node overload. The root's name is not
		/// checked, so any root with the expected child elements loads.
		/// </summary>
		public void LoadSerialization(string Serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(Serialization);
			LoadSerialization(doc.DocumentElement);
		}

		/// <summary>
		/// Reads each known child element by name, and an absent element leaves that property at
		/// its current value, so loading into a reused instance can mix old and new data. Malformed
		/// text in a numeric, date or boolean element makes the matching Convert call throw after
		/// the earlier properties have already been assigned.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
			XmlNode nd = node.SelectSingleNode("Branch");
			if (nd != null)
			{
				this.Branch = nd.InnerText;
			}
			nd = node.SelectSingleNode("ClientName");
			if (nd != null)
			{
				this.ClientName = nd.InnerText;
			}
			nd = node.SelectSingleNode("ClientNumber");
			if (nd != null)
			{
				this.ClientNumber = nd.InnerText;
			}
			nd = node.SelectSingleNode("ExpectedDate");
			if (nd != null)
			{
				this.ExpectedDate = Convert.ToDateTime(nd.InnerText, System.Globalization.CultureInfo.InvariantCulture);
			}
			nd = node.SelectSingleNode("FreeOnBoard");
			if (nd != null)
			{
				this.FOBName = nd.InnerText;
			}
			nd = node.SelectSingleNode("HoldDate");
			if (nd != null)
			{
				this.HoldDate = Convert.ToDateTime(nd.InnerText, System.Globalization.CultureInfo.InvariantCulture);
			}
			nd = node.SelectSingleNode("POID");
			if (nd != null)
			{
				this.ID = Convert.ToInt32(nd.InnerText);
			}
			nd = node.SelectSingleNode("IsStock");
			if (nd != null)
			{
				// Convert.ToBoolean accepts "True" or "False" in any case, which is what
				// bool.ToString wrote.
				this.IsStock = Convert.ToBoolean(nd.InnerText);
			}
			nd = node.SelectSingleNode("Type");
			if (nd != null)
			{
				this.Type = (PurchaseOrderType)Convert.ToInt32(nd.InnerText);
			}
			nd = node.SelectSingleNode("POComment");
			if (nd != null)
			{
				this.POComment = nd.InnerText;
			}
			nd = node.SelectSingleNode("PONumber");
			if (nd != null)
			{
				this.PONumber = nd.InnerText;
			}
			nd = node.SelectSingleNode("PurchaseDate");
			if (nd != null)
			{
				this.PurchaseDate = Convert.ToDateTime(nd.InnerText, System.Globalization.CultureInfo.InvariantCulture);
			}
			nd = node.SelectSingleNode("ShippingCost");
			if (nd != null)
			{
				// Assigning through the property also sets the shipping-cost null flag to false.
				this.ShippingCost = Convert.ToDouble(nd.InnerText, System.Globalization.CultureInfo.InvariantCulture);
			}
			nd = node.SelectSingleNode("ShippingMethod");
			if (nd != null)
			{
				this.ShippingMethod = nd.InnerText;
			}
			nd = node.SelectSingleNode("SONumber");
			if (nd != null)
			{
				this.SONumber = nd.InnerText;
			}
			nd = node.SelectSingleNode("Status");
			if (nd != null)
			{
				this.Status = (PurchaseOrderStatus)Convert.ToInt32(nd.InnerText);
			}
			nd = node.SelectSingleNode("Vendor");
			if (nd != null)
			{
				this.Vendor = nd.InnerText;
			}
			nd = node.SelectSingleNode("VendorInvoiceNumber");
			if (nd != null)
			{
				this.VendorInvoiceNumber = nd.InnerText;
			}
			nd = node.SelectSingleNode("ViewComment");
			if (nd != null)
			{
				this.ViewComment = nd.InnerText;
			}
			nd = node.SelectSingleNode("IsSent");
			if (nd != null)
			{
				this.IsSent = Convert.ToBoolean(nd.InnerText);
			}
			nd = node.SelectSingleNode("POMethod");
			if (nd != null)
			{
				// The parsed integer is narrowed to a byte before the enum cast, the same
				// conversion the binary loader uses.
				this.POMethod = (POFaxEmailMethods)(byte)Convert.ToInt32(nd.InnerText);
			}
			nd = node.SelectSingleNode("Confirmed");
			if (nd != null)
			{
				this.Confirmed = Convert.ToBoolean(nd.InnerText);
			}
		}
		#endregion

		#region public properties

		public string VendorInvoiceNumber
		{ get { return m_sVendorInvoiceNumber; } set { m_sVendorInvoiceNumber = value; } }

		/// <summary>
		/// Backed by m_sComment, which is separate from the POComment field; the two are written to
		/// XML under different element names.
		/// </summary>
		public string ViewComment
		{ get { return m_sComment; } set { m_sComment = value; } }

		public bool IsStock
		{ get { return bIsStock; } set { bIsStock = value; } }

		public PurchaseOrderType Type
		{ get { return ePurchaseOrderType; } set { ePurchaseOrderType = value; } }

		public string FOBName
		{ get { return sFOBName; } set { sFOBName = value; } }

		public int ID
		{ get { return iID; } set { iID = value; } }

		public string PONumber
		{ get { return sPONumber; } set { sPONumber = value; } }

		public string Vendor
		{ get { return sVendor; } set { sVendor = value; } }

		public string Branch
		{ get { return sBranch; } set { sBranch = value; } }

		public string ShippingMethod
		{ get { return sShippingMethod; } set { sShippingMethod = value; } }

		public DateTime ExpectedDate
		{ get { return dtExpectedDate; } set { dtExpectedDate = value; } }

		/// <summary>
		/// Any assignment, even 0, marks the cost as present by clearing bShippingCostIsNull.
		/// </summary>
		public double ShippingCost
		{ get { return fShippingCost; } set { bShippingCostIsNull = false; fShippingCost = value; } }

		/// <summary>
		/// Read-only. It becomes false on the first ShippingCost assignment and stays false.
		/// </summary>
		public bool ShippingCostIsNull
		{ get { return bShippingCostIsNull; } }

		public PurchaseOrderStatus Status
		{ get { return eStatus; } set { eStatus = value; } }

		public DateTime PurchaseDate
		{ get { return dtPurchaseDate; } set { dtPurchaseDate = value; } }

		public string SONumber
		{ get { return sSONumber; } set { sSONumber = value; } }

		public string ClientName
		{ get { return m_sClientName; } set { m_sClientName = value; } }

		public string ClientNumber
		{ get { return m_sClientNumber; } set { m_sClientNumber = value; } }

		public string POComment
		{ get { return m_sPOComment; } set { m_sPOComment = value; } }

		public DateTime HoldDate
		{ get { return m_dtHoldDate; } set { m_dtHoldDate = value; } }

		public bool? IsSent
		{ get { return m_IsSent; } set { m_IsSent = value; } }

		public POFaxEmailMethods POMethod
		{ get { return m_ePOMethod; } set { m_ePOMethod = value; } }

		public string VendorShipment
		{ get { return m_sVendorShipment; } set { m_sVendorShipment = value; } }

		public bool AwaitingAcceptance
		{
			get { return m_AwaitingAcceptance; }
			set { m_AwaitingAcceptance = value; }
		}

		public int VendorID
		{
			get { return m_iVendorID; }
			set { m_iVendorID = value; }
		}
		/// <summary>
		/// Confirmed and the three branch properties below are auto-properties; only Confirmed
		/// appears in either serialization format.
		/// </summary>
		public bool Confirmed { get; set; }

		public string ReceivingBranch { get; set; }

		public string ShippingBranch { get; set; }

		public string ManufacturingBranch { get; set; }

		#endregion

		#region Data-object methods

		#region Binary Serialization

		/// <summary>
		/// The first value of every binary stream; LoadBinarySerialization throws when a stream's
		/// leading version differs from this number.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;
		/// <summary>
		/// Writes the version, then each field in a fixed sequence. LoadBinarySerialization reads
		/// them back by position with no names, so adding, removing or reordering a field here
		/// needs the same change there.
		/// </summary>
		protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer,  bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);

			writer.Write(this.Branch);
			writer.Write(this.ClientName);
			writer.Write(this.ClientNumber);
			writer.Write(this.ExpectedDate);
			writer.Write(this.FOBName);
			writer.Write(this.HoldDate);
			writer.Write(this.ID);
			writer.Write(this.IsStock);
			writer.Write(this.POComment);
			writer.Write(this.PONumber);
			writer.Write(this.PurchaseDate);
			writer.Write(this.ShippingCost);
			writer.Write(this.ShippingMethod);
			writer.Write(this.SONumber);
			writer.WriteOptimized((int)this.Status);
			writer.Write(this.Vendor);
			writer.Write(this.VendorInvoiceNumber);
			writer.Write(this.ViewComment);

			// WriteNullable keeps IsSent's null state, which ReadNullableBoolean reads back.
			writer.WriteNullable(this.IsSent);
			writer.Write((int)this.POMethod);
			writer.Write(this.Confirmed);

			writer.Write((int)this.Type);

			return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer,  CalledFromParent);
		}
		/// <summary>
		/// Checks the version before reading any field, then assigns the fields in the order the
		/// writer used.
		/// </summary>
		protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader,  bool CalledFromParent)
		{
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());

			this.Branch = reader.ReadString();
			this.ClientName = reader.ReadString();
			this.ClientNumber = reader.ReadString();
			this.ExpectedDate = reader.ReadDateTime();
			this.FOBName = reader.ReadString();
			this.HoldDate = reader.ReadDateTime();
			this.ID = reader.ReadInt32();
			this.IsStock = reader.ReadBoolean();
			this.POComment = reader.ReadString();
			this.PONumber = reader.ReadString();
			this.PurchaseDate = reader.ReadDateTime();
			// Because this goes through the ShippingCost setter, a binary-loaded object always
			// reports ShippingCostIsNull as false.
			this.ShippingCost = reader.ReadDouble();
			this.ShippingMethod = reader.ReadString();
			this.SONumber = reader.ReadString();
			this.Status = (PurchaseOrderStatus)reader.ReadOptimizedInt32();
			this.Vendor = reader.ReadString();
			this.VendorInvoiceNumber = reader.ReadString();
			this.ViewComment = reader.ReadString();

			this.IsSent = reader.ReadNullableBoolean();
			this.POMethod = (POFaxEmailMethods)(byte)reader.ReadOptimizedInt32();
			this.Confirmed = reader.ReadBoolean();
			this.Type = (PurchaseOrderType)reader.ReadOptimizedInt32();

			// When this object is nested in a parent's stream, the reader stays open so the parent
			// can keep reading after it; only a top-level load closes it.
			if (!CalledFromParent)
				reader.Close();
		}
		#endregion

		#endregion

	}
}
