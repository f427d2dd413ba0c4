/*
 * Holds one queued fax or e-mail job and moves it between processes in two formats: an XML string
 * built element by element, and the shared binary format. The job covers the document bytes,
 * addressing, status, dates, parent links and a list of secondary entries. Both formats write the
 * secondary list through that list's own serializers, so changes there change these outputs too.
 * The XML and binary readers fill an existing instance in place; FaxQueueDataList does so on
 * freshly constructed objects, whose constructor already supplies an ID and an empty secondary
 * list. Field order in the binary pair and element names in the XML pair must stay matched.
 */
using System;
using System.Globalization;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;
using TraceTool;

namespace ZALDETIA.CommonLibrary
{
	public class FaxQueueData : WELLERIABinarySerialization
	{
		/// <summary>
		/// Written at the head of the binary form; a load that reads any other number throws before
		/// touching the fields.
		/// </summary>
		private const int m_iBinarySerializeVersion = 1;
		private Guid gID;
		
		private byte[] btFaxData;
		private Guid gParentID;
		private int iParentID;
		private FaxDataParentIDTypes eFaxDataParentIDType;
		private FaxDataTypes eFaxDataType;
		private FaxEmailMethods m_faxEmailMethod;
		private FaxDataSources eFaxDataSource;
		private FaxStatuses eFaxStatus;
		private DateTime dtQueueDate;
		private Guid gSubmitterUserID;
		private int iTryCount;
		private string sHeader;
		private DateTime dtSentDate;
		private string sErrorMessage;
		private string sIntegrationID;
		private string sFaxNumber;
		private string sEmail;
		private string sFileAndPath;
		/// <summary>
		/// Created in the constructor; both serializers and Clone dereference it without a null
		/// check, so assigning null through the setter makes them throw.
		/// </summary>
		private FaxQueueSecondaryList alFaxQueueSecondaryList;
		private int m_poNumber;
		private int m_invoiceNumber;
		private string m_sFaxNumberFrom;
		private string m_sEmailAddressFrom;
		private DateTime m_dtHoldDate;
		private bool m_bFaxDataIsZipped;
		private string m_sEmailBody;

		#region Public Methods

		/// <summary>
		/// Every new instance gets a fresh random ID, which the loaders later overwrite with the
		/// stored one.
		/// </summary>
		public FaxQueueData()
		{
			alFaxQueueSecondaryList = new FaxQueueSecondaryList();
			gID = Guid.NewGuid();
		}

		/// <summary>
		/// The copy gets a new ID so it stands as a separate queue entry. The fax bytes array is
		/// shared by reference, and the secondary list is copied item by item through CloneMe.
		/// </summary>
		public FaxQueueData Clone()
		{
			return new FaxQueueData
				{
					FaxData = this.FaxData, //This doesn't get deep copied, but shouldn't really change.
					ID = Guid.NewGuid(),
					ParentID = ParentID,
					FaxDataParentIDType = FaxDataParentIDType,
					FaxDataType = FaxDataType,
					FaxEmailMethod = FaxEmailMethod,
					FaxDataSource = FaxDataSource,
					FaxStatus = FaxStatus,
					QueueDate = QueueDate,
					SubmitterUserID = SubmitterUserID,
					TryCount = TryCount,
					Header = Header,
					SentDate = SentDate,
					ErrorMessage = ErrorMessage,
					IntegrationID = IntegrationID,
					FaxNumber = FaxNumber,
					Email = this.Email,
					FileAndPath = FileAndPath,
					FaxQueueSecondaryList = FaxQueueSecondaryList.CloneMe(),
					PONumber = PONumber,
					InvoiceNumber = InvoiceNumber,
					FaxNumberFrom = FaxNumberFrom,
					EmailAddressFrom = EmailAddressFrom,
					FaxDataIsZipped = FaxDataIsZipped,
					EmailBody = this.EmailBody
				};
		}

		/// <summary>
		/// Builds the XML form with one child element per value under a FaxQueueData root. Enums
		/// are written as integers, dates in a fixed invariant pattern, and Guids and numbers
		/// through ToString. Passing false leaves out the document bytes and the zipped flag, which
		/// the loader treats as optional.
		/// </summary>
		public string GetSerialization(bool IncludeFaxData)
		{
			StringBuilder s = new StringBuilder();
			var writer = XmlWriter.Create(s, XmlSettingHelper.GetSettings());
			// Invariant culture makes the date text match the pattern that ParseExact expects on
			// load, whatever the local culture of either machine.
			CultureInfo enUS = CultureInfo.InvariantCulture;

			writer.WriteStartElement("FaxQueueData");

			writer.WriteStartElement("Email", null);
			writer.WriteString(Email);
			writer.WriteEndElement();

			writer.WriteStartElement("EmailAddressFrom", null);
			writer.WriteString(EmailAddressFrom);
			writer.WriteEndElement();

			writer.WriteStartElement("EmailBody", null);
			writer.WriteString(EmailBody);
			writer.WriteEndElement();

			writer.WriteStartElement("ErrorMessage", null);
			writer.WriteString(ErrorMessage);
			writer.WriteEndElement();

			if (IncludeFaxData)
			{
				writer.WriteStartElement("FaxData", null);
				// A null or empty array still produces an empty FaxData element, which the loader
				// reads as no data and skips.
				if (FaxData != null && FaxData.Length != 0)
				{
					writer.WriteBase64(FaxData, 0, FaxData.GetLength(0));
				}
				writer.WriteEndElement();

				writer.WriteStartElement("FaxDataIsZipped", null);
				writer.WriteString(m_bFaxDataIsZipped.ToString());
				writer.WriteEndElement();
			}

			writer.WriteStartElement("FaxDataParentIDType", null);
			writer.WriteString(Convert.ToInt32(this.FaxDataParentIDType).ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("FaxDataSource", null);
			writer.WriteString(Convert.ToInt32(this.FaxDataSource).ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("FaxDataType", null);
			writer.WriteString(Convert.ToInt32(this.FaxDataType).ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("FaxEmailMethod", null);
			writer.WriteString(Convert.ToInt32(this.FaxEmailMethod).ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("FaxNumber", null);
			writer.WriteString(FaxNumber);
			writer.WriteEndElement();

			writer.WriteStartElement("FaxNumberFrom", null);
			writer.WriteString(FaxNumberFrom);
			writer.WriteEndElement();

			writer.WriteStartElement("FaxQueueSecondaryList", null);
			// The secondary list is its own XML document, written here as escaped text rather than
			// as child elements. The loader reads InnerText, which unescapes it, and parses that
			// string again.
			writer.WriteString(this.FaxQueueSecondaryList.GetSerialization());
			writer.WriteEndElement();

			writer.WriteStartElement("FaxStatus", null);
			writer.WriteString(Convert.ToInt32(this.FaxStatus).ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("FileAndPath", null);
			writer.WriteString(FileAndPath);
			writer.WriteEndElement();

			writer.WriteStartElement("Header", null);
			writer.WriteString(Header);
			writer.WriteEndElement();

			writer.WriteStartElement("HoldDate", null);
			// The seconds-only pattern drops the fractional part and DateTimeKind. After a round
			// trip, the time is cut to the whole second and has Kind Unspecified.
			writer.WriteString(HoldDate.ToString("yyyy-MM-dd HH:mm:ss",enUS));
			writer.WriteEndElement();

			writer.WriteStartElement("ID", null);
			writer.WriteString(ID.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("IntegrationID", null);
			writer.WriteString(IntegrationID);
			writer.WriteEndElement();

			writer.WriteStartElement("InvoiceNumber", null);
			writer.WriteString(InvoiceNumber.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("ParentID", null);
			writer.WriteString(ParentID.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("ParentIntID", null);
			writer.WriteString(ParentIntID.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("PONumber", null);
			writer.WriteString(PONumber.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("QueueDate", null);
			writer.WriteString(QueueDate.ToString("yyyy-MM-dd HH:mm:ss",enUS));
			writer.WriteEndElement();

			writer.WriteStartElement("SentDate", null);
			writer.WriteString(SentDate.ToString("yyyy-MM-dd HH:mm:ss",enUS));
			writer.WriteEndElement();

			writer.WriteStartElement("SubmitterUserID", null);
			writer.WriteString(SubmitterUserID.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("TryCount", null);
			writer.WriteString(TryCount.ToString());
			writer.WriteEndElement();

			writer.WriteEndElement();
			
			writer.Flush();
			writer.Close();
			return s.ToString();
		}

		public string GetSerialization()
		{
			return GetSerialization(true);
		}

		/// <summary>
		/// Parses the whole string and hands its root element to the node overload; malformed XML
		/// throws from LoadXml before any property is set.
		/// </summary>
		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			LoadSerialization(doc.DocumentElement);
		}

		/// <summary>
		/// Finds each element by name, so child order does not matter. Only FaxData and
		/// FaxDataIsZipped may be absent. Any other missing element makes SelectSingleNode return
		/// null, the next InnerText access throws, and the object is left partly filled.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
			CultureInfo enUS = CultureInfo.InvariantCulture;
			XmlNode f = node.SelectSingleNode("Email");//Not validated

			Email = f.InnerText;

			f = node.SelectSingleNode("EmailAddressFrom");

			EmailAddressFrom = f.InnerText;

			f = node.SelectSingleNode("ErrorMessage");

			ErrorMessage = f.InnerText;

			// When FaxData is missing or empty, the current value is kept, which is null on a new
			// instance.
			f = node.SelectSingleNode("FaxData");
			if (f != null)
			{
				string s = f.InnerText;
				if (s.Length > 0)
				{
					byte[] Buffer = Convert.FromBase64String(s);
					FaxData = Buffer;
				}
			}

			f = node.SelectSingleNode("FaxDataIsZipped");
			if (f != null) //Not validating because no errors if tag not present
			{
				FaxDataIsZipped = Convert.ToBoolean(f.InnerText);
			}

			f = node.SelectSingleNode("FaxDataParentIDType");

			// Enum values are cast straight from the stored integer, so an unknown number becomes
			// an undefined enum value instead of an error.
			FaxDataParentIDType = (FaxDataParentIDTypes) Convert.ToInt32(f.InnerText);

			f = node.SelectSingleNode("FaxDataSource");

			FaxDataSource = (FaxDataSources) Convert.ToInt32(f.InnerText);

			f = node.SelectSingleNode("FaxDataType");

			FaxDataType = (FaxDataTypes) Convert.ToInt32(f.InnerText);

			f = node.SelectSingleNode("FaxEmailMethod");

			FaxEmailMethod = (FaxEmailMethods) Convert.ToInt32(f.InnerText);

			f = node.SelectSingleNode("FaxNumber");

			FaxNumber = f.InnerText;

			f = node.SelectSingleNode("FaxNumberFrom");

			FaxNumberFrom = f.InnerText;

			f = node.SelectSingleNode("EmailBody");

			EmailBody = f.InnerText;

			f = node.SelectSingleNode("FaxQueueSecondaryList");
			// Parsed items are added to whatever the list already holds, so loading into an
			// instance that has entries appends to them.
			FaxQueueSecondaryList.LoadSerialization(f.InnerText);

			f = node.SelectSingleNode("FaxStatus");

			FaxStatus = (FaxStatuses) Convert.ToInt32(f.InnerText);

			f = node.SelectSingleNode("FileAndPath");

			FileAndPath = f.InnerText;

			f = node.SelectSingleNode("Header");

			Header = f.InnerText;

			f = node.SelectSingleNode("HoldDate");

			// ParseExact accepts only the exact pattern GetSerialization writes; any other layout
			// throws FormatException.
			HoldDate = DateTime.ParseExact(f.InnerText, "yyyy-MM-dd HH:mm:ss", enUS);

			f = node.SelectSingleNode("ID");

			// The stored ID replaces the one the constructor generated.
			ID = new Guid(f.InnerText);

			f = node.SelectSingleNode("IntegrationID");

			IntegrationID = f.InnerText;

			f = node.SelectSingleNode("InvoiceNumber");

			InvoiceNumber = Int32.Parse(f.InnerText);

			f = node.SelectSingleNode("ParentID");

			ParentID = new Guid(f.InnerText);

			f = node.SelectSingleNode("ParentIntID");

			ParentIntID = Int32.Parse(f.InnerText);

			f = node.SelectSingleNode("PONumber");

			PONumber = Int32.Parse(f.InnerText);

			f = node.SelectSingleNode("QueueDate");

			QueueDate = DateTime.ParseExact(f.InnerText, "yyyy-MM-dd HH:mm:ss", enUS);

			f = node.SelectSingleNode("SentDate");

			SentDate = DateTime.ParseExact(f.InnerText, "yyyy-MM-dd HH:mm:ss", enUS);

			f = node.SelectSingleNode("SubmitterUserID");

			SubmitterUserID = new Guid(f.InnerText);

			f = node.SelectSingleNode("TryCount");

			TryCount = Int32.Parse(f.InnerText);
		}

		#endregion

		#region Public Properties

		public string FileAndPath
		{
			get { return sFileAndPath; }
			set { sFileAndPath = value; }
		}

		public Guid ID
		{
			get{return gID;}
			set{gID = value;}
		}
		
		/// <summary>
		/// The setter keeps the caller's array itself, so later changes to that array show through
		/// this property.
		/// </summary>
		public byte[] FaxData
		{
			get{return btFaxData;}
			set
			{
				btFaxData = value;
			}
		}

		public bool FaxDataIsZipped
		{
			get{return m_bFaxDataIsZipped;}
			set{m_bFaxDataIsZipped = value;}
		}

		public Guid ParentID
		{
			get{return gParentID;}
			set{gParentID = value;}
		}

		public int ParentIntID
		{
			get{return iParentID;}
			set{iParentID = value;}
		}

		public FaxDataParentIDTypes FaxDataParentIDType
		{
			get{return eFaxDataParentIDType;}
			set{eFaxDataParentIDType = value;}
		}

		public FaxDataTypes FaxDataType
		{
			get{return eFaxDataType;}
			set{eFaxDataType = value;}
		}

		public FaxEmailMethods FaxEmailMethod
		{
			get{return m_faxEmailMethod;}
			set{m_faxEmailMethod = value;}
		}

		public FaxDataSources FaxDataSource
		{
			get{return eFaxDataSource;}
			set{eFaxDataSource = value;}
		}

		public FaxStatuses FaxStatus
		{
			get{return eFaxStatus;}
			set{eFaxStatus = value;}
		}

		public DateTime QueueDate
		{
			get{return dtQueueDate;}
			set{dtQueueDate = value;}
		}

		public Guid SubmitterUserID
		{
			get{return gSubmitterUserID;}
			set{gSubmitterUserID = value;}
		}

		public int TryCount
		{
			get{return iTryCount;}
			set{iTryCount = value;}
		}

		public string Header
		{
			get{return sHeader;}
			set{sHeader = value;}
		}

		public DateTime SentDate
		{
			get{return dtSentDate;}
			set{dtSentDate = value;}
		}

		public string ErrorMessage
		{
			get{return sErrorMessage;}
			set{sErrorMessage = value;}
		}

		public string IntegrationID
		{
			get{return sIntegrationID;}
			set{sIntegrationID = value;}
		}

		public string FaxNumber
		{
			get{return sFaxNumber;}
			set{sFaxNumber = value;}
		}

		public string Email
		{
			get{return sEmail;}
			set{sEmail = value;}
		}

		public FaxQueueSecondaryList FaxQueueSecondaryList
		{
			get{return alFaxQueueSecondaryList;}
			set{alFaxQueueSecondaryList = value;}
		}
		
		public int PONumber
		{
			get{return m_poNumber;}
			set{m_poNumber = value;}
		}

		public int InvoiceNumber
		{
			get{return m_invoiceNumber;}
			set{m_invoiceNumber = value;}
		}

		public string FaxNumberFrom
		{
			get{return m_sFaxNumberFrom;}
			set{m_sFaxNumberFrom = value;}
		}

		public string EmailAddressFrom
		{
			get{return m_sEmailAddressFrom;}
			set{m_sEmailAddressFrom = value;}
		}

		public DateTime HoldDate
		{
			get{return m_dtHoldDate;}
			set{m_dtHoldDate = value;}
		}

		public string EmailBody
		{
			get { return this.m_sEmailBody; }
			set { this.m_sEmailBody = value; }
		}

		#endregion

		#region Binary Serialization
		/// <summary>
		/// Writes the fields in a fixed order after the version. LoadBinarySerialization reads them
		/// back in exactly this order, so adding, removing or moving a value must be done in both
		/// methods together.
		/// </summary>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.Write(Email);
			writer.Write(EmailAddressFrom);
			writer.Write(ErrorMessage);
			writer.Write(FaxData);
			// Enums are written as integers, which the loader casts back to their types.
			writer.WriteOptimized(Convert.ToInt32(FaxDataParentIDType));
			writer.WriteOptimized(Convert.ToInt32(FaxDataSource));
			writer.WriteOptimized(Convert.ToInt32(FaxDataType));
			writer.WriteOptimized(Convert.ToInt32(FaxEmailMethod));
			writer.Write(FaxNumber);
			writer.Write(FaxNumberFrom);
			// The secondary list writes its own part inline into the same writer, between
			// FaxNumberFrom and FaxStatus.
			FaxQueueSecondaryList.GetBinarySerialization(writer);
			writer.WriteOptimized(Convert.ToInt32(FaxStatus));
			writer.Write(FileAndPath);
			writer.Write(Header);
			writer.Write(HoldDate);
			writer.Write(ID);
			writer.Write(IntegrationID);
			writer.Write(InvoiceNumber);
			writer.Write(ParentID);
			writer.Write(ParentIntID);
			writer.Write(PONumber);
			writer.Write(QueueDate);
			writer.Write(SentDate);
			writer.Write(SubmitterUserID);
			writer.WriteOptimized(TryCount);
			writer.Write(FaxDataIsZipped);
			writer.Write(EmailBody);
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		/// <summary>
		/// Rejects any stream whose leading version differs, then reads fields in the order
		/// GetBinarySerialization wrote them. A difference in order would shift every later value
		/// onto the wrong property.
		/// </summary>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			Email = reader.ReadString();
			EmailAddressFrom = reader.ReadString();
			ErrorMessage = reader.ReadString();
			FaxData = reader.ReadByteArray();
			FaxDataParentIDType = (FaxDataParentIDTypes) reader.ReadOptimizedInt32();
			FaxDataSource = (FaxDataSources) reader.ReadOptimizedInt32();
			FaxDataType = (FaxDataTypes) reader.ReadOptimizedInt32();
			FaxEmailMethod = (FaxEmailMethods) reader.ReadOptimizedInt32();
			FaxNumber = reader.ReadString();
			FaxNumberFrom = reader.ReadString();
			// The secondary list reads its part from the same reader, so it must consume exactly
			// what its writer produced before FaxStatus is read.
			FaxQueueSecondaryList.LoadBinarySerialization(reader);
			FaxStatus = (FaxStatuses) reader.ReadOptimizedInt32();
			FileAndPath = reader.ReadString();
			Header = reader.ReadString();
			HoldDate = reader.ReadDateTime();
			ID = reader.ReadGuid();
			IntegrationID = reader.ReadString();
			InvoiceNumber = reader.ReadInt32();
			ParentID = reader.ReadGuid();
			ParentIntID = reader.ReadInt32();
			PONumber = reader.ReadInt32();
			QueueDate = reader.ReadDateTime();
			SentDate = reader.ReadDateTime();
			SubmitterUserID = reader.ReadGuid();
			TryCount = reader.ReadOptimizedInt32();
			FaxDataIsZipped = reader.ReadBoolean();
			EmailBody = reader.ReadString();
            
			// Closes the reader only for a standalone load; when CalledFromParent is true the
			// caller keeps reading from it.
			if (!CalledFromParent)
			reader.Close();					
		}
		#endregion
	    /// <summary>
	    /// These auto-properties are not written by either the XML or the binary serialization, and
	    /// Clone does not copy them. Their values are therefore lost on any round trip or clone.
	    /// </summary>
	    public FaxMessageType MessageType { get; set; }
	    public FaxMessageType ParentType { get; set; }
	    public ContactReasonType ContactReason { get; set; }
	    public DateTime DateModified { get; set; }
	    public string ExtraData { get; set; }
	    public string FaxID { get; set; }
	    public Guid FaxWebServiceID { get; set; }
	    public byte[] FileData { get; set; }
	    public string FileName { get; set; }
	    public string History { get; set; }
	    public Guid? OriginalBatchQueueId { get; set; }
	    public string RepName { get; set; }
	}

	
}
