/*
 * Holds the state of one PO line item (status codes, shipping and invoicing flags, quantity,
 * notes, related order references, rapid-response settings and dates) and moves it in and out of
 * two formats. GetSerialization writes fixed child elements under a polineitem root.
 * LoadSerialization matches children by name, so absent or unknown elements leave fields
 * untouched. Binary serialization writes a version, then the scalar fields in a fixed order, then
 * all booleans packed into one named bit container, and the reader must mirror that order exactly.
 * HaveData decides whether anything was set by comparing against a freshly constructed instance.
 */
using System;

using WeltaRia.WebCommon;
using System.IO;
using System.Text;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary.Quotation
{
    #region Work Item #9147
    /// <summary>
    /// The base class's hooks GetBinarySerialization and LoadBinarySerialization are overridden
    /// below. The public properties are plain wrappers over the m_ fields and do no validation.
    /// </summary>
    public class clsPOLineItem : WELLERIABinarySerialization
    {
        #region Private Member Variables
        /// <summary>
        /// LoadBinarySerialization throws when a stream carries any value other than this one, so
        /// the writing and reading sides must share it.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private const int m_ciSerializationVersion = 1;
        private Guid m_gPOLineItemID;
        private int m_iStatusCode1;
        private int m_iStatusCode2;
        private bool m_bIntegrationStatus1;
        private bool m_bIntegrationStatus2;
        private bool m_bShipped;
        private bool m_bInvoiced;
        private bool m_bShippable;
        private float m_fOrderQty;
        private bool m_bRapidResponse;
        private bool m_bRapidResponseAllowed;
        private int m_iOrginalTranslatedNumber;
        private string m_sSpecialNotes;
        private string m_sSpecialNotesSystem;
        /// <summary>
        /// These related-order fields and the two error messages start as empty strings through
        /// their initializers, because the default constructor does not assign them.
        /// </summary>
        private string m_sRelatedOrderNumber = "";
        private string m_sRelatedLineNumber = "";
        /// <summary>
        /// MinValue stands for no book date, and it is still written to both XML and binary output.
        /// </summary>
        private DateTime m_dtBookDate;
        private bool m_bRelatedInfoFromCopy;
        private string m_sErrorMessage1 = "";
        private string m_sErrorMessage2 = "";
        private int m_iRapidResponseCategoryID;
        private int m_iRapidResponseReasonID;
        private int m_iRapidResponseTypeID;
        private string m_sShippingLabelNote;

        #endregion
        #region	Public Properties
        public Guid POLineItemID
        {
            get
            {
                return m_gPOLineItemID;
            }
            set
            {
                m_gPOLineItemID = value;
            }
        }
        public int StatusCode1
        {
            get
            {
                return m_iStatusCode1;
            }
            set
            {
                m_iStatusCode1 = value;
            }
        }
        public int StatusCode2
        {
            get
            {
                return m_iStatusCode2;
            }
            set
            {
                m_iStatusCode2 = value;
            }
        }
        public bool IntegrationStatus1
        {
            get
            {
                return m_bIntegrationStatus1;
            }
            set
            {
                m_bIntegrationStatus1 = value;
            }
        }
        public bool IntegrationStatus2
        {
            get
            {
                return m_bIntegrationStatus2;
            }
            set
            {
                m_bIntegrationStatus2 = value;
            }
        }
        public bool Shipped
        {
            get
            {
                return m_bShipped;
            }
            set
            {
                m_bShipped = value;
            }
        }
        public bool Invoiced
        {
            get
            {
                return m_bInvoiced;
            }
            set
            {
                m_bInvoiced = value;
            }
        }
        public bool Shippable
        {
            get
            {
                return m_bShippable;
            }
            set
            {
                m_bShippable = value;
            }
        }
        public float OrderQty
        {
            get
            {
                return m_fOrderQty;
            }
            set
            {
                m_fOrderQty = value;
            }
        }
        public bool RapidResponse
        {
            get
            {
                return m_bRapidResponse;
            }
            set
            {
                m_bRapidResponse = value;
            }
        }
        public bool RapidResponseAllowed
        {
            get
            {
                return m_bRapidResponseAllowed;
            }
            set
            {
                m_bRapidResponseAllowed = value;
            }
        }
        public int OrginalTranslatedNumber
        {
            get
            {
                return m_iOrginalTranslatedNumber;
            }
            set
            {
                m_iOrginalTranslatedNumber = value;
            }
        }
        public string SpecialNotes
        {
            get
            {
                return m_sSpecialNotes;
            }
            set
            {
                m_sSpecialNotes = value;
            }
        }
       
        public System.DateTime BookDate
        {
            get
            {
                return m_dtBookDate;

            }
            set
            {
                m_dtBookDate = value;
            }
        }
        /// <summary>
        /// this is for POLineItem.SpecialNotesSystem
        /// </summary>
        public string SpecialNotesSystem
        {
            get
            {
                return m_sSpecialNotesSystem;
            }
            set
            {
                m_sSpecialNotesSystem = value;
            }
        }
        public string RelatedOrderNumber
        {
            get
            {
                return m_sRelatedOrderNumber;
            }
            set
            {
                m_sRelatedOrderNumber = value;
            }
        }
        public string RelatedLineNumber
        {
            get
            {
                return m_sRelatedLineNumber;
            }
            set
            {
                m_sRelatedLineNumber = value;
            }
        }
        public bool RelatedInfoFromCopy
        {
            get
            {
                return m_bRelatedInfoFromCopy;
            }
            set
            {
                m_bRelatedInfoFromCopy = value;
            }
        }
        public string ErrorMessage1
        {
            get
            {
                return m_sErrorMessage1;
            }
            set
            {
                m_sErrorMessage1 = value;
            }
        }
        public string ErrorMessage2
        {
            get
            {
                return m_sErrorMessage2;
            }
            set
            {
                m_sErrorMessage2 = value;
            }
        }
        public int RapidResponseCategoryID
        {
            get
            {
                return m_iRapidResponseCategoryID;
            }
            set
            {
                m_iRapidResponseCategoryID = value;
            }
        }
        public int RapidResponseReasonID
        {
            get
            {
                return m_iRapidResponseReasonID;
            }
            set
            {
                m_iRapidResponseReasonID = value;
            }
        }
        public int RapidResponseTypeID
        {
            get
            {
                return m_iRapidResponseTypeID;
            }
            set
            {
                m_iRapidResponseTypeID = value;
            }
        }
        public string ShippingLabelNote
        {
            get
            {
                return m_sShippingLabelNote;
            }
            set
            {
                m_sShippingLabelNote = value;
            }
        }
        /// <summary>
        /// EstimatedArrivalDate also uses MinValue to mean unset, and in that case XML output
        /// leaves its element out.
        /// </summary>
        public bool BookDateDirty { get; set; }
        public DateTime EstimatedArrivalDate { get; set; }

        #endregion

        #region Public functions
        /// <summary>
        /// Updates only the fields whose elements appear under pnode. It matches children by
        /// element name, ignores unknown names and never checks the root name. An element that
        /// appears twice is applied twice, so the last occurrence wins. OrderQty and the dates are
        /// parsed with the culture named in an optional CultureInfo attribute, and with the
        /// invariant culture when there is none. The int fields, parsed without a provider, use the
        /// current culture.
        /// </summary>
        public void LoadSerialization(XmlNode pnode)
        {
            // Both forms are accepted, so text with or without seconds loads. GetSerialization
            // writes only the shorter form, so seconds are dropped on a round trip.
            string[] SerializedDateFormats = new string[] { "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm" };

            XmlNode attribute;
            IFormatProvider formatProvider = CultureInfo.InvariantCulture;
            // With a CultureInfo attribute of de-DE, OrderQty text "1,5" parses as 1.5, while
            // "1.5" reads the dot as a group separator and becomes 15. An unknown culture name
            // throws. GetSerialization never writes this attribute and formats invariantly, so its
            // own output always loads with the invariant culture.
            if (pnode.Attributes != null && pnode.Attributes.Count > 0)
            {
                attribute = pnode.Attributes.GetNamedItem("CultureInfo");
                if (attribute != null)
                    formatProvider = new CultureInfo(attribute.Value, true);
            }
            foreach (XmlNode child in pnode.ChildNodes)
            {
                // Comment and text nodes are skipped so that only elements reach the switch.
                if (child.NodeType != XmlNodeType.Element)
                    continue;
                string value = child.InnerText;
                switch (child.Name)
                {

                    case "POLineItemID":
                        // new Guid throws FormatException on text that is not a GUID, and the
                        // current ID is left as it was.
                        POLineItemID = new Guid(value);
                        break;
                    case "IntegrationStatus1":
                        // Boolean.Parse accepts the True/False text that bool.ToString writes,
                        // ignoring case and surrounding whitespace, but it throws on an empty
                        // element.
                        IntegrationStatus1 = Boolean.Parse(value);
                        break;
                    case "IntegrationStatus2":
                        IntegrationStatus2 = Boolean.Parse(value);
                        break;
                    case "Invoiced":
                        Invoiced = Boolean.Parse(value);
                        break;
                    case "OrderQty":
                        OrderQty = float.Parse(value, formatProvider);
                        break;
                    case "OrginalTranslatedNumber":
                        // No provider is passed, so the current culture applies here, unlike
                        // OrderQty.
                        OrginalTranslatedNumber = int.Parse(value);
                        break;
                    case "RapidResponse":
                        RapidResponse = Boolean.Parse(value);
                        break;
                    case "RapidResponseAllowed":
                        RapidResponseAllowed = Boolean.Parse(value);
                        break;
                    case "Shippable":
                        Shippable = Boolean.Parse(value);
                        break;
                    case "Shipped":
                        Shipped = Boolean.Parse(value);
                        break;
                    case "StatusCode1":
                        StatusCode1 = int.Parse(value);
                        break;
                    case "StatusCode2":
                        StatusCode2 = int.Parse(value);
                        break;
                    case "SpecialNotes":
                        SpecialNotes = value;
                        break;
                    case "SpecialNotesSystem":
                        SpecialNotesSystem = value;
                        break;
                    case "RelatedOrderNumber":
                        RelatedOrderNumber = value;
                        break;
                    case "RelatedLineNumber":
                        RelatedLineNumber = value;
                        break;
                    case "RelatedInfoFromCopy":
						// An empty element hits continue, which moves the foreach on to the next
						// child and keeps the current value. This flag is the only one that
						// tolerates empty text.
						if (string.IsNullOrEmpty(value))
							continue;
                        RelatedInfoFromCopy = Boolean.Parse(value);
                        break;
                    case "ErrorMessage1":
                        ErrorMessage1 = value;
                        break;
                    case "ErrorMessage2":
                        ErrorMessage2 = value;
                        break;
                    case "RapidResponseCategoryID":
                        RapidResponseCategoryID = int.Parse(value);
                        break;
                    case "RapidResponseReasonID":
                        RapidResponseReasonID = int.Parse(value);
                        break;
                    case "RapidResponseTypeID":
                        RapidResponseTypeID = int.Parse(value);
                        break;
                    case "ShippingLabelNote":
                        ShippingLabelNote = value;
                        break;
                    case "BookDate":
                        // An empty BookDate keeps the current value. Otherwise the text must match
                        // one of the two formats exactly or ParseExact throws, and
                        // DateTimeStyles.None gives a result of unspecified Kind.
                        if (!string.IsNullOrEmpty(value))
                            // allow multiple SerializedDateFormats to be read in as text
                            BookDate = DateTime.ParseExact(value, SerializedDateFormats, formatProvider, DateTimeStyles.None);
                        break;
                    case "BookDateDirty":
                        BookDateDirty = Boolean.Parse(value);
                        break;
                    case "EstimatedArrivalDate":
                        // allow multiple SerializedDateFormats to be read in as text
                            EstimatedArrivalDate = DateTime.ParseExact(value, SerializedDateFormats, formatProvider, DateTimeStyles.None);
                        break;
                }
            }
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xDocument = new XmlDocument();
            xDocument.LoadXml(serialization);
            LoadSerialization(xDocument.DocumentElement);

        }

        /// <summary>
        /// Writes one polineitem element onto a writer owned by the caller and leaves that writer
        /// open; the caller must flush and close it, as the string overload does. Booleans come out
        /// as True/False. Strings go through WriteString, which escapes markup characters and
        /// writes null as an empty element, so a null note loads back as an empty string.
        /// </summary>
        public void GetSerialization(bool ForExport, bool isTwoSteper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing, XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("polineitem");

            //We don't want following blocks to be translated so use InvariantCulture 
            var invariantCulture = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("POLineItemID");
            myXmlTextWriter.WriteString(POLineItemID.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("IntegrationStatus1");
            myXmlTextWriter.WriteString(IntegrationStatus1.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("IntegrationStatus2");
            myXmlTextWriter.WriteString(IntegrationStatus2.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Invoiced");
            myXmlTextWriter.WriteString(Invoiced.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("OrderQty");
            // The invariant culture makes the decimal separator always a dot. For example, 2.5 is
            // written as "2.5" and reads back as 2.5 when no CultureInfo attribute is present.
            myXmlTextWriter.WriteString(OrderQty.ToString(invariantCulture));
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("OrginalTranslatedNumber");
            myXmlTextWriter.WriteString(OrginalTranslatedNumber.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("RapidResponse");
            myXmlTextWriter.WriteString(RapidResponse.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("RapidResponseAllowed");
            myXmlTextWriter.WriteString(RapidResponseAllowed.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Shippable");
            myXmlTextWriter.WriteString(Shippable.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Shipped");
            myXmlTextWriter.WriteString(Shipped.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Shipped");
            myXmlTextWriter.WriteString(Shipped.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("StatusCode1");
            myXmlTextWriter.WriteString(StatusCode1.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("StatusCode2");
            myXmlTextWriter.WriteString(StatusCode2.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SpecialNotes");
            myXmlTextWriter.WriteString(SpecialNotes);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SpecialNotesSystem");
            myXmlTextWriter.WriteString(SpecialNotesSystem);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("RelatedLineNumber");
            myXmlTextWriter.WriteString(RelatedLineNumber);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("RelatedOrderNumber");
            myXmlTextWriter.WriteString(RelatedOrderNumber);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("RelatedInfoFromCopy");
            myXmlTextWriter.WriteString(RelatedInfoFromCopy.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ErrorMessage1");
            myXmlTextWriter.WriteString(ErrorMessage1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ErrorMessage2");
            myXmlTextWriter.WriteString(ErrorMessage2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("RapidResponseCategoryID");
            myXmlTextWriter.WriteString(RapidResponseCategoryID.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("RapidResponseReasonID");
            myXmlTextWriter.WriteString(RapidResponseReasonID.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("RapidResponseTypeID");
            myXmlTextWriter.WriteString(RapidResponseTypeID.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShippingLabelNote");
            myXmlTextWriter.WriteString(ShippingLabelNote);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("BookDate");
            // Always written, even at MinValue, and only to the minute, so a value that had
            // seconds reads back different from the one written.
            myXmlTextWriter.WriteString(m_dtBookDate.ToString("yyyy-MM-dd HH:mm", invariantCulture));
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("BookDateDirty");
            myXmlTextWriter.WriteString(BookDateDirty.ToString());
            myXmlTextWriter.WriteEndElement();
            // When the value is unset the element is omitted, and a later load then leaves the
            // target's existing value in place.
            if (EstimatedArrivalDate != DateTime.MinValue)
            {
                myXmlTextWriter.WriteStartElement("EstimatedArrivalDate");
                myXmlTextWriter.WriteString(EstimatedArrivalDate.ToString("yyyy-MM-dd HH:mm", invariantCulture));
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();
        }
        /// <summary>
        /// Builds a writer over a StringBuilder with the shared settings and writes through the
        /// overload above. It flushes and closes the writer before reading the text, because output
        /// still buffered in the writer would otherwise be missing.
        /// </summary>
        public string GetSerialization(bool ForExport, bool isTwoSteper, bool IncludeCustomerPricing, bool SerializeEmptyFields, bool forHashing)
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            GetSerialization(ForExport, isTwoSteper, IncludeCustomerPricing, SerializeEmptyFields, forHashing, myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return sb.ToString();
        }

        /// <summary>
        /// this returns whether any other POLineItem props have non-default values
        /// </summary>
        /// <returns></returns>
        public bool HaveData()
        {
            // A field counts as data when it differs from its constructor default. For example,
            // OrderQty 0 with SpecialNotes "" counts as empty, while OrderQty 1 or SpecialNotes
            // null returns true. POLineItemID is not compared, since each new instance gets a
            // fresh Guid. BookDate, BookDateDirty and the three RapidResponse ID fields are not
            // compared either, so they alone never make this return true.
            clsPOLineItem tempItem = new clsPOLineItem();

            if (this.IntegrationStatus1 != tempItem.IntegrationStatus1)
                return true;

            if (this.IntegrationStatus2 != tempItem.IntegrationStatus2)
                return true;

            if (this.Invoiced != tempItem.Invoiced)
                return true;

            // The float comparison is exact, so any nonzero quantity counts, and NaN also returns
            // true because NaN never equals 0.
            if (this.OrderQty != tempItem.OrderQty)
                return true;

            if (this.OrginalTranslatedNumber != tempItem.OrginalTranslatedNumber)
                return true;
            if (this.RapidResponse != tempItem.RapidResponse)
                return true;
            if (this.RapidResponseAllowed != tempItem.RapidResponseAllowed)
                return true;
            if (this.Shippable != tempItem.Shippable)
                return true;
            if (this.Shipped != tempItem.Shipped)
                return true;
            if (this.StatusCode1 != tempItem.StatusCode1)
                return true;
            if (this.StatusCode2 != tempItem.StatusCode2)
                return true;
            if (this.SpecialNotes != tempItem.SpecialNotes)
                return true;
            if (this.SpecialNotesSystem != tempItem.SpecialNotesSystem)
                return true;
            if (this.RelatedLineNumber != tempItem.RelatedLineNumber)
                return true;
            if (this.RelatedOrderNumber != tempItem.RelatedOrderNumber)
                return true;
            if (this.RelatedInfoFromCopy != tempItem.RelatedInfoFromCopy)
                return true;
            if (this.ErrorMessage1 != tempItem.ErrorMessage1)
                return true;
            if (this.ErrorMessage2 != tempItem.ErrorMessage2)
                return true;
            if (this.ShippingLabelNote != tempItem.ShippingLabelNote)
                return true;
            if (this.EstimatedArrivalDate != tempItem.EstimatedArrivalDate)
                return true;
            return false;
        }
        #endregion

        #region clsPOLineItem Constructor
        /// <summary>
        /// Each call draws a new random POLineItemID, so two default instances never share an ID.
        /// Fields not set here keep their initializers or type defaults.
        /// </summary>
        public clsPOLineItem()
        {
            IntegrationStatus1 = false;
            IntegrationStatus2 = false;
            Invoiced = false;
            OrderQty = (float)0;
            OrginalTranslatedNumber = 0;
            POLineItemID = Guid.NewGuid();
            RapidResponse = false;
            RapidResponseAllowed = false;
            Shippable = false;
            Shipped = false;
            StatusCode1 = 0;
            StatusCode2 = 0;
            SpecialNotes = "";
            SpecialNotesSystem = "";
            m_dtBookDate = DateTime.MinValue;
            m_iRapidResponseCategoryID = 0;
            m_iRapidResponseReasonID = 0;
            m_iRapidResponseTypeID = 0;
            ShippingLabelNote = "";
            EstimatedArrivalDate = DateTime.MinValue;
        }
        /// <summary>
        /// Copies oMaster's POLineItemID too, so the copy identifies the same line item.
        /// RelatedInfoFromCopy and BookDateDirty are not assigned and stay false. A null oMaster
        /// throws NullReferenceException.
        /// </summary>
        public clsPOLineItem(clsPOLineItem oMaster)
        {
            IntegrationStatus1 = oMaster.IntegrationStatus1;
            IntegrationStatus2 = oMaster.IntegrationStatus2;
            Invoiced = oMaster.Invoiced;
            OrderQty = oMaster.OrderQty;
            OrginalTranslatedNumber = oMaster.OrginalTranslatedNumber;
            POLineItemID = oMaster.POLineItemID;
            RapidResponse = oMaster.RapidResponse;
            RapidResponseAllowed = oMaster.RapidResponseAllowed;
            Shippable = oMaster.Shippable;
            Shipped = oMaster.Shipped;
            StatusCode1 = oMaster.StatusCode1;
            StatusCode2 = oMaster.StatusCode2;
            SpecialNotes = oMaster.SpecialNotes;
            SpecialNotesSystem = oMaster.SpecialNotesSystem;
            m_dtBookDate = oMaster.BookDate;
            RelatedOrderNumber = oMaster.RelatedOrderNumber;
            RelatedLineNumber = oMaster.RelatedLineNumber;
            ErrorMessage1 = oMaster.ErrorMessage1;
            ErrorMessage2 = oMaster.ErrorMessage2;
            RapidResponseCategoryID = oMaster.RapidResponseCategoryID;
            RapidResponseReasonID = oMaster.RapidResponseReasonID;
            RapidResponseTypeID = oMaster.RapidResponseTypeID;
            ShippingLabelNote = oMaster.ShippingLabelNote;
            EstimatedArrivalDate = oMaster.EstimatedArrivalDate;
        }
        #endregion

        #region clsPOLineItem Binary Serialization Routines
        /// <summary>
        /// Writes the version and then each scalar field in a fixed order that
        /// LoadBinarySerialization mirrors line for line. Adding, removing or moving a field on one
        /// side only would shift every later read, so both methods and the version constant have to
        /// change together.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(BookDate);
            writer.Write(ErrorMessage1);
            writer.Write(ErrorMessage2);
            writer.Write(OrderQty);
            writer.Write(OrginalTranslatedNumber);
            writer.Write(POLineItemID);
            writer.WriteOptimized(RapidResponseCategoryID);
            writer.WriteOptimized(RapidResponseReasonID);
            writer.WriteOptimized(RapidResponseTypeID);
            writer.Write(RelatedLineNumber);
            writer.Write(RelatedOrderNumber);
            writer.Write(ShippingLabelNote);
            writer.Write(SpecialNotes);
            writer.Write(SpecialNotesSystem);
            writer.WriteOptimized(StatusCode1);
            writer.WriteOptimized(StatusCode2);
            writer.Write(EstimatedArrivalDate);
            // All nine booleans go last, packed into one bit container keyed by name instead of
            // being written one by one.
            GetBinarySerializationBitFlags().GetBinarySerialization(writer);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The version is read first, and any value other than the current constant throws
            // before a field is overwritten.
            int iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            BookDate = reader.ReadDateTime();
            ErrorMessage1 = reader.ReadString();
            ErrorMessage2 = reader.ReadString();
            // Each read type must match its write. OrderQty is a single and
            // OrginalTranslatedNumber a plain Int32, because both went through Write, while the
            // status codes and the RapidResponse IDs use the optimized int reads.
            OrderQty = reader.ReadSingle();
            OrginalTranslatedNumber = reader.ReadInt32();
            POLineItemID = reader.ReadGuid();
            RapidResponseCategoryID = reader.ReadOptimizedInt32();
            RapidResponseReasonID = reader.ReadOptimizedInt32();
            RapidResponseTypeID = reader.ReadOptimizedInt32();
            RelatedLineNumber = reader.ReadString();
            RelatedOrderNumber = reader.ReadString();
            ShippingLabelNote = reader.ReadString();
            SpecialNotes = reader.ReadString();
            SpecialNotesSystem = reader.ReadString();
            StatusCode1 = reader.ReadOptimizedInt32();
            StatusCode2 = reader.ReadOptimizedInt32();
            EstimatedArrivalDate = reader.ReadDateTime();
            // The flag container sits after every scalar field in the stream, so it is read last
            // and then unpacked into the boolean properties.
            var flags = new FENMEROBitContainerCollection();
            flags.LoadBinarySerialization(reader);
            ReadBinarySerializationBitFlags(flags);                       
            // A nested load leaves the reader open for the parent's remaining data; only a
            // top-level load closes it.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

        /// <summary>
        /// The key strings here must match those in ReadBinarySerializationBitFlags one for one,
        /// since each flag is found again only by its key.
        /// </summary>
        private FENMEROBitContainerCollection GetBinarySerializationBitFlags()
        {
            var flags = new FENMEROBitContainerCollection {
                ["IntegrationStatus1"] = IntegrationStatus1,
                ["IntegrationStatus2"] = IntegrationStatus2,
                ["Invoiced"] = Invoiced,
                ["RapidResponse"] = RapidResponse,
                ["RapidResponseAllowed"] = RapidResponseAllowed,
                ["RelatedInfoFromCopy"] = RelatedInfoFromCopy,
                ["Shippable"] = Shippable,
                ["Shipped"] = Shipped,
                ["BookDateDirty"] = BookDateDirty};
            return flags;
        }

        /// <summary>
        /// Restores each boolean from the container, using the same keys that
        /// GetBinarySerializationBitFlags wrote.
        /// </summary>
        private void ReadBinarySerializationBitFlags(FENMEROBitContainerCollection flags)
        {
            IntegrationStatus1 = flags["IntegrationStatus1"];
            IntegrationStatus2 = flags["IntegrationStatus2"];
            Invoiced = flags["Invoiced"];            
            RapidResponse = flags["RapidResponse"];
            RapidResponseAllowed = flags["RapidResponseAllowed"];
            RelatedInfoFromCopy = flags["RelatedInfoFromCopy"];
            Shippable = flags["Shippable"];
            Shipped = flags["Shipped"];
            BookDateDirty = flags["BookDateDirty"];            
        }
    }
    // END WORK ITEM 9147
}
#endregion
