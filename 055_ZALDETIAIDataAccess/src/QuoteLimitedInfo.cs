/*
 * Carries a summary of one quote, plus nested child summaries, and converts it to and from XML and
 * binary forms. The XML path writes one element per value, omits some values when they equal the
 * constructor defaults, and reads values back by element name. Element order therefore does not
 * matter, but every element read without a null check must be present. The binary path writes the
 * values in a fixed sequence behind a version number and packs the seven boolean flags into one
 * BitVector32, so reading must follow exactly the same order. In both forms the children are
 * serialized inside their parent, which gives a recursive tree.
 */
using System;
using System.Collections.Specialized;
using System.Text;
using System.Xml;

using System.Globalization;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.IDataAccess
{
    public class QuoteLimitedInfo : WELLERIABinarySerialization
    {

        /// <summary>
        /// Written first in the binary form and compared on load; any other value makes
        /// LoadBinarySerialization throw.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;
        Guid gQuoteID; 
        string sQuoteName;
        string sProjectName;
        QuoteStatus status;
        string sQuoteNumber;
        QuoteErrors qe;
        String m_sQuoteErrorMessage;
        QuoteFlags qf;
        int iDirty;
        QuoteLocations location;
        bool bReadOnly;
        bool m_bHasLinesThatHaveNotBeenOrdered;
        /// <summary>
        /// Created by the constructor, so Children is non-null unless a caller assigns null through
        /// the setter.
        /// </summary>
        QuoteLimitedInfoList alChildren;
        ChildQuoteTypes m_oChildType;
        bool m_bInvoiced;
        bool m_bHasNoManufacturerLines;
        DateTime m_dEarliestLRD;
        bool m_bAllItemsPastLRD;
        bool m_bHasChildQuotes;
        bool m_bQuoteShell;

        /// <summary>
        /// Sets the defaults. The zero prices, DateTime.MinValue creation date, empty PO number and
        /// Unknown type are exactly the values GetSerialization leaves out, and LoadSerialization
        /// keeps them when those elements are absent.
        /// </summary>
        public QuoteLimitedInfo()
        {
            this.ProjectID = -1;
            alChildren = new QuoteLimitedInfoList();

            this.TotalDealerPrice = 0;
            this.TotalTwoStepPrice = 0;
            this.TotalCustomerPrice = 0;
            this.CreationDate = DateTime.MinValue;
            this.PONumber = string.Empty;
            this.QuoteType = QuoteTypes.Unknown;
        }

        public Guid QuoteID
        {
            get { return gQuoteID; }
            set { gQuoteID = value; }
        }

        public String QuoteName
        {
            get { return sQuoteName; }
            set { sQuoteName = value; }
        }

        public String ProjectName
        {
            get { return sProjectName; }
            set { sProjectName = value; }
        }

        /// <summary>
        /// Defaults to -1 and is written in both forms whatever its value.
        /// </summary>
        public int ProjectID
        {
            get;
            set;
        }

        /// <summary>
        /// Kept as a double, but the binary form passes it through decimal and back, as do the
        /// other two totals.
        /// </summary>
        public double TotalDealerPrice
        {
            get;
            set;
        }

        public double TotalTwoStepPrice
        {
            get;
            set;
        }

        public double TotalCustomerPrice
        {
            get;
            set;
        }

        /// <summary>
        /// The XML form keeps only the date part, while the binary form keeps the whole value.
        /// </summary>
        public DateTime CreationDate
        {
            get;
            set;
        }

        public string PONumber
        {
            get;
            set;
        }

        public QuoteTypes QuoteType
        {
            get;
            set;
        }

        public QuoteStatus Status
        {
            get { return status; }
            set { status = value; }
        }

        /// <summary>
        /// The XML form leaves this out when it equals NotScheduled.
        /// </summary>
        public ScheduledStatus ManufacturingStatus
        {
            get;
            set;
        }

        public String QuoteNumber
        {
            get { return sQuoteNumber; }
            set { sQuoteNumber = value; }
        }

        public QuoteErrors QuoteError
        {
            get { return qe; }
            set { qe = value; }
        }
        /// <summary>
        /// Only gets set when QuoteError gets set to something.
        /// </summary>
        public String QuoteErrorMessage
        {
            get { return m_sQuoteErrorMessage; }
            set { m_sQuoteErrorMessage = value; }
        }
        public QuoteFlags QuoteFlag
        {
            get { return qf; }
            set { qf = value; }
        }

        public int Dirty
        {
            get { return iDirty; }
            set { iDirty = value; }
        }

        public QuoteLocations Location
        {
            get { return location; }
            set { location = value; }
        }


		/// <summary>
		/// SubQuotes for original quote,
		/// Parent for projected and revision quotes
		/// </summary>
		public QuoteLimitedInfoList Children
		{
			// Must not be null, because both serialization paths and GetQuote call into it without
			// a check.
			get { return alChildren; }
			set { alChildren = value; }
		}
        
        public bool ReadOnly
        {
            get { return bReadOnly; }
            set { bReadOnly = value; }
        }

        public bool HasLinesThatHaveNotBeenOrdered
        {
            get { return m_bHasLinesThatHaveNotBeenOrdered; }
            set { m_bHasLinesThatHaveNotBeenOrdered = value; }
        }

        public bool HasNoManufacturerLines
        {
            get { return m_bHasNoManufacturerLines; }
            set { m_bHasNoManufacturerLines = value; }
        }

        public ChildQuoteTypes ChildType
        {
            get { return m_oChildType; }
            set { m_oChildType = value; }
        }

        public bool Invoiced
        {
            get { return m_bInvoiced; }
            set { m_bInvoiced = value; }
        }

        /// <summary>
        /// The XML form keeps only the date part, while the binary form keeps the full value
        /// including the time.
        /// </summary>
        public DateTime EarliestLRD
        {
            get { return m_dEarliestLRD; }
            set { m_dEarliestLRD = value; }
        }

        public bool AllLinesPastLRD
        {
            get { return m_bAllItemsPastLRD; }
            set { m_bAllItemsPastLRD = value; }
        }

        /// <summary>
        /// A stored flag kept separately from Children; nothing in this class keeps it in step with
        /// the list's count.
        /// </summary>
        public bool HasChildQuotes
        {
            get { return m_bHasChildQuotes; }
            set { m_bHasChildQuotes = value; }
        }

        public string OpportunityID { get; set; }

    	public bool QuoteShell
    	{
			get { return m_bQuoteShell; }
			set { m_bQuoteShell = value; }
    	}

		public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            // Output is built in memory in the StringBuilder using writer settings from the shared
            // helper.
            XmlWriter writer = XmlWriter.Create(
				sb, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

			writer.WriteStartElement("QuoteLimitedInfo");
			
			writer.WriteStartElement("Children");
            // The children's full XML is written as escaped text, not as nested elements.
            // LoadSerialization therefore reads it back through InnerText and parses it a second
            // time.
            writer.WriteString(Children.GetSerialization());
			writer.WriteEndElement();

			writer.WriteStartElement("ChildType");
			// Enums are stored as their integer values, so a value of 3 becomes "3" and is cast
			// back on load.
			writer.WriteString(Convert.ToInt32(ChildType).ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("Dirty");
			writer.WriteString(Dirty.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("ELRD");
            // Only the date part is written, with the invariant culture, so any time of day is
            // dropped and the invariant parse on load reads it back.
            writer.WriteString(EarliestLRD.Date.ToString(CultureInfo.InvariantCulture));
			writer.WriteEndElement();

			writer.WriteStartElement("AllLinesPastLRD");
			// Booleans are written as "True" or "False", which bool.Parse accepts on load.
			writer.WriteString(AllLinesPastLRD.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("HasChildQuotes");
			writer.WriteString(HasChildQuotes.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("HasLinesThatHaveNotBeenOrdered");
			writer.WriteString(HasLinesThatHaveNotBeenOrdered.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("HasNoManufacturerLines");
			writer.WriteString(HasNoManufacturerLines.ToString());
			writer.WriteEndElement();
			
			writer.WriteStartElement("Invoiced");
			writer.WriteString(Invoiced.ToString());
			writer.WriteEndElement();
			
			writer.WriteStartElement("Location");
			writer.WriteString(Convert.ToInt32(Location).ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("ProjectName");
			writer.WriteString(ProjectName);
			writer.WriteEndElement();

			writer.WriteStartElement("QuoteError");
			writer.WriteString(Convert.ToInt32(QuoteError).ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("QuoteFlag");
			writer.WriteString(Convert.ToInt32(QuoteFlag).ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("QuoteID");
			writer.WriteString(QuoteID.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("QuoteName");
			writer.WriteString(QuoteName);
			writer.WriteEndElement();

			writer.WriteStartElement("QuoteNumber");
			writer.WriteString(QuoteNumber);
			writer.WriteEndElement();

			writer.WriteStartElement("ReadOnly");
			writer.WriteString(ReadOnly.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("Status");
			writer.WriteString(Convert.ToInt32(Status).ToString());
			writer.WriteEndElement();

            writer.WriteStartElement("ProjectID");
            writer.WriteString(this.ProjectID.ToString());
            writer.WriteEndElement();

            // The above items need to be written but the manufacturing status only gets written when it's got a value
            if (ManufacturingStatus != ScheduledStatus.NotScheduled)
            {
                writer.WriteStartElement("ManufacturingStatus");
                writer.WriteString(Convert.ToInt32(ManufacturingStatus).ToString());
                writer.WriteEndElement();            
            }

            // Totals are written only when positive, so a zero or negative total is left out and
            // reloads as 0. The number text uses the current culture, matching the double.Parse
            // used on load.
            if (TotalDealerPrice > 0)
            {
                writer.WriteStartElement("TotalDealerPrice");
                writer.WriteString(TotalDealerPrice.ToString());
                writer.WriteEndElement();
            }

            if (TotalTwoStepPrice > 0)
            {
                writer.WriteStartElement("TotalTwoStepPrice");
                writer.WriteString(TotalTwoStepPrice.ToString());
                writer.WriteEndElement();
            }

            if (TotalCustomerPrice > 0)
            {
                writer.WriteStartElement("TotalCustomerPrice");
                writer.WriteString(TotalCustomerPrice.ToString());
                writer.WriteEndElement();
            }

            // A creation date is written only when it is later than DateTime.MinValue, and then
            // only its date part.
            if (CreationDate > DateTime.MinValue)
            {
                writer.WriteStartElement("QuoteDate");
                writer.WriteString(CreationDate.Date.ToString(CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(PONumber))
            {
                writer.WriteStartElement("PONumber");
                writer.WriteString(PONumber);
                writer.WriteEndElement();
            }

            if (QuoteType != QuoteTypes.Unknown)
            {
                writer.WriteStartElement("QuoteType");
                writer.WriteString(Convert.ToInt32(QuoteType).ToString());
                writer.WriteEndElement();
            }

            // Always written, although LoadSerialization treats it as optional, so text without it
            // still loads.
            writer.WriteStartElement("OpportunityID");
            writer.WriteString(OpportunityID);
            writer.WriteEndElement();

			writer.WriteStartElement("QuoteShell");
			writer.WriteString(QuoteShell.ToString());
			writer.WriteEndElement();

            // Closes the root element. Flush then Close pushes all buffered output into the
            // StringBuilder before it is read.
            writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			
			return sb.ToString();
        }

		public void LoadSerialization(string serialization)
		{
            CultureInfo SYSTEM_LANGUAGE = CultureInfo.InvariantCulture;

			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
            // Parses the whole text and passes its root element to the node overload, which does
            // the actual reading.
            LoadSerialization(doc.DocumentElement);
		}

		/// <summary>
		/// Elements read without a null check are required, because a missing one makes
		/// SelectSingleNode return null and the InnerText access throw. Optional elements keep
		/// whatever value the object already has when they are absent; on a new object that is the
		/// constructor default.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
            CultureInfo SYSTEM_LANGUAGE = CultureInfo.InvariantCulture;

			XmlNode childNode = node.SelectSingleNode("Children");
            // The Children text holds a complete QuoteLimitedInfoList document, which the list
            // parses again. Loaded items are appended to the existing list rather than replacing
            // it.
            Children.LoadSerialization(childNode.InnerText);

			childNode = node.SelectSingleNode("ChildType");
			// Integers are cast to the enum without a range check, so an unknown number loads as
			// an undefined enum value.
			ChildType = (ChildQuoteTypes)int.Parse(childNode.InnerText);

            childNode = node.SelectSingleNode("Dirty");
			// int.Parse uses the current culture, as does the Dirty.ToString used on write.
			Dirty = int.Parse(childNode.InnerText);

            childNode = node.SelectSingleNode("ELRD");
            // Parsed with the invariant culture to match the way ELRD was written.
            EarliestLRD = DateTime.Parse(childNode.InnerText, CultureInfo.InvariantCulture);

            childNode = node.SelectSingleNode("AllLinesPastLRD");
            AllLinesPastLRD = bool.Parse(childNode.InnerText);

			childNode = node.SelectSingleNode("HasChildQuotes");
			HasChildQuotes = bool.Parse(childNode.InnerText);

			childNode = node.SelectSingleNode("HasLinesThatHaveNotBeenOrdered");
			HasLinesThatHaveNotBeenOrdered = bool.Parse(childNode.InnerText);

			childNode = node.SelectSingleNode("HasNoManufacturerLines");
			// Unlike the other flags, this element is optional.
			if (childNode != null)
			{
				HasNoManufacturerLines = bool.Parse(childNode.InnerText);
			}

			childNode = node.SelectSingleNode("Invoiced");
			Invoiced = bool.Parse(childNode.InnerText);

            childNode = node.SelectSingleNode("Location");
			Location = (QuoteLocations)int.Parse(childNode.InnerText);
			
			childNode = node.SelectSingleNode("ProjectName");
			ProjectName = childNode.InnerText;

			childNode = node.SelectSingleNode("QuoteError");
			QuoteError = (QuoteErrors)int.Parse(childNode.InnerText);

			childNode = node.SelectSingleNode("QuoteFlag");
			QuoteFlag = (QuoteFlags) int.Parse(childNode.InnerText);
			
			childNode = node.SelectSingleNode("QuoteID");
			// The text must be in Guid format, such as the output of Guid.ToString, or the
			// constructor throws FormatException.
			QuoteID = new Guid(childNode.InnerText);

			childNode = node.SelectSingleNode("QuoteName");
			QuoteName = childNode.InnerText;

			childNode = node.SelectSingleNode("QuoteNumber");
			QuoteNumber = childNode.InnerText;

			childNode = node.SelectSingleNode("ReadOnly");
			ReadOnly = bool.Parse(childNode.InnerText);

			childNode = node.SelectSingleNode("Status");
			Status = (QuoteStatus) int.Parse(childNode.InnerText);

		    childNode = node.SelectSingleNode("ProjectID");
            this.ProjectID = int.Parse(childNode.InnerText);

            childNode = node.SelectSingleNode("ManufacturingStatus");
            if (childNode != null)
            {
                ManufacturingStatus = (ScheduledStatus) int.Parse(childNode.InnerText);
            }

            childNode = node.SelectSingleNode("TotalDealerPrice");
            if (childNode != null)
            {
                // double.Parse uses the current culture, mirroring the ToString used in
                // GetSerialization.
                this.TotalDealerPrice = double.Parse(childNode.InnerText);
            }

            childNode = node.SelectSingleNode("TotalTwoStepPrice");
            if (childNode != null)
            {
                this.TotalTwoStepPrice = double.Parse(childNode.InnerText);
            }

            childNode = node.SelectSingleNode("TotalCustomerPrice");
            if (childNode != null)
            {
                this.TotalCustomerPrice = double.Parse(childNode.InnerText);
            }

            childNode = node.SelectSingleNode("QuoteDate");
            if (childNode != null)
            {
                this.CreationDate = DateTime.Parse(childNode.InnerText, CultureInfo.InvariantCulture);
            }

            childNode = node.SelectSingleNode("PONumber");
            if (childNode != null)
            {
                this.PONumber = childNode.InnerText;
            }

            childNode = node.SelectSingleNode("QuoteType");
            if (childNode != null)
            {
                this.QuoteType = (QuoteTypes)int.Parse(childNode.InnerText);
            }

            childNode = node.SelectSingleNode("OpportunityID");
            if (childNode != null)
            {
                OpportunityID = childNode.InnerText;
            }

            // QuoteShell is required, so text without this element fails to load.
            childNode = node.SelectSingleNode("QuoteShell");
	        QuoteShell = bool.Parse(childNode.InnerText);
		}

        #region BinarySerialization

        /// <summary>
        /// CreateMask() gives 1 and each chained call doubles the previous mask. The seven flags
        /// therefore take bits 1, 2, 4, 8, 16, 32 and 64 in declaration order, and reordering these
        /// lines would move bits and misread data already written.
        /// </summary>
        static readonly int m_bitReadOnly = BitVector32.CreateMask();
        static readonly int m_bitHasLinesThatHaveNotBeenOrdered = BitVector32.CreateMask(m_bitReadOnly);
        static readonly int m_bitInvoiced = BitVector32.CreateMask(m_bitHasLinesThatHaveNotBeenOrdered);
        static readonly int m_bitHasNoManufacturerLines = BitVector32.CreateMask(m_bitInvoiced);
        static readonly int m_bitAllLinesPastLRD = BitVector32.CreateMask(m_bitHasNoManufacturerLines);
        static readonly int m_bitHasChildQuotes = BitVector32.CreateMask(m_bitAllLinesPastLRD);
		static readonly int m_bitQuoteShell = BitVector32.CreateMask(m_bitHasChildQuotes);

        /// <summary>
        /// Retrieves a binary serization of the object (including 
        /// all children, if any).
        /// </summary>
        protected override Byte[] GetBinarySerialization(
            SerializationWriter writer,
            Boolean CalledFromParent)
        {
            // The version goes first so the loader can reject data in another layout before
            // reading anything else.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // Children are written inline, before this object's own values, and
            // LoadBinarySerialization reads them back at the same point.
            this.Children.GetBinarySerialization(writer);

            // Every write from here on must match a read in LoadBinarySerialization one for one,
            // in the same order. A value written with Write must be read with the plain reader
            // call, and a value written with WriteOptimized with the optimized call; for example,
            // QuoteName uses Write while ProjectName uses WriteOptimized.
            writer.WriteOptimized(Convert.ToInt32(this.ChildType));
            writer.WriteOptimized(this.Dirty);
            writer.WriteOptimized(Convert.ToInt32(this.Location));
            writer.WriteOptimized(Convert.ToInt32(this.QuoteError));
            writer.WriteOptimized(Convert.ToInt32(this.QuoteFlag));
            writer.Write(this.QuoteID);
            writer.Write(this.QuoteName);
            writer.Write(this.QuoteNumber);
            writer.Write(this.EarliestLRD);
            writer.WriteOptimized(Convert.ToInt32(this.Status));
            
            writer.WriteOptimized(this.ProjectName);
            writer.WriteOptimized(this.ProjectID);
            writer.WriteOptimized(Convert.ToInt32(this.ManufacturingStatus));

            // Doubles are converted to decimal here and back to double on load. A double outside
            // decimal's range, or NaN, makes Convert.ToDecimal throw OverflowException.
            writer.WriteOptimized(Convert.ToDecimal(this.TotalDealerPrice));
            writer.WriteOptimized(Convert.ToDecimal(this.TotalTwoStepPrice));
            writer.WriteOptimized(Convert.ToDecimal(this.TotalCustomerPrice));
            writer.Write(this.CreationDate);

            writer.Write(this.PONumber);
            writer.WriteOptimized(Convert.ToInt32(this.QuoteType));

            //Bool flags
            writer.WriteOptimized(GetBinarySerializationBitFlags());
            // OpportunityID is the last value in the stream, so any value appended after it must
            // also be read last.
            writer.Write(OpportunityID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Converts to a mini (BitVector32) from each of the bool flags.
        /// </summary>
        /// <returns></returns>
        private BitVector32 GetBinarySerializationBitFlags()
        {
            // Each flag is set through the BitVector32 indexer with its mask. For example,
            // ReadOnly and Invoiced true with the rest false gives 1 + 4 = 5.
            return new BitVector32
            {
                [m_bitReadOnly] = this.ReadOnly,
                [m_bitHasLinesThatHaveNotBeenOrdered] = this.HasLinesThatHaveNotBeenOrdered,
                [m_bitHasNoManufacturerLines] = this.HasNoManufacturerLines,
                [m_bitInvoiced] = this.Invoiced,
                [m_bitAllLinesPastLRD] = this.AllLinesPastLRD,
                [m_bitHasChildQuotes] = this.HasChildQuotes,
				[m_bitQuoteShell] = this.QuoteShell
            };
        }

        /// <summary>
        /// Populates the collection of flags from the serialization.
        /// </summary>
        /// <param name="flags"></param>
        private void ReadBinarySerializationBitFlags(BitVector32 flags)
        {
            // Each flag is tested with the same mask used when writing, so a stored 5 sets
            // ReadOnly and Invoiced and clears the other five.
            this.ReadOnly = flags[m_bitReadOnly];
            this.HasLinesThatHaveNotBeenOrdered = flags[m_bitHasLinesThatHaveNotBeenOrdered];
            this.HasNoManufacturerLines = flags[m_bitHasNoManufacturerLines];
            this.Invoiced = flags[m_bitInvoiced];
            this.AllLinesPastLRD = flags[m_bitAllLinesPastLRD];
            this.HasChildQuotes = flags[m_bitHasChildQuotes];
			this.QuoteShell = flags[m_bitQuoteShell];
        }
        /// <summary>
        /// Loads the object from a binary serialization.
        /// </summary>
        protected override void LoadBinarySerialization(
            SerializationReader reader,
            Boolean CalledFromParent)
        {
            // A mismatched version throws before any field is assigned, which leaves the object
            // unchanged.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            // Children are read into the existing list at the same point in the stream where they
            // were written.
            this.Children.LoadBinarySerialization(reader);

            this.ChildType = (ChildQuoteTypes)reader.ReadOptimizedInt32();
            this.Dirty = reader.ReadOptimizedInt32();
            // Assigns the backing fields location and status directly; their properties do nothing
            // more, so the result is the same as using them.
            this.location = (QuoteLocations)reader.ReadOptimizedInt32();
            this.QuoteError = (QuoteErrors)reader.ReadOptimizedInt32();
            this.QuoteFlag = (QuoteFlags)reader.ReadOptimizedInt32();
            this.QuoteID = reader.ReadGuid();
            this.QuoteName = reader.ReadString();
            this.QuoteNumber = reader.ReadString();
            this.EarliestLRD = reader.ReadDateTime();

            this.status = (QuoteStatus)reader.ReadOptimizedInt32();
            this.ProjectName = reader.ReadOptimizedString();
            this.ProjectID = reader.ReadOptimizedInt32();
            this.ManufacturingStatus = (ScheduledStatus)reader.ReadOptimizedInt32();

            this.TotalDealerPrice = Convert.ToDouble(reader.ReadOptimizedDecimal());
            this.TotalTwoStepPrice = Convert.ToDouble(reader.ReadOptimizedDecimal());
            this.TotalCustomerPrice = Convert.ToDouble(reader.ReadOptimizedDecimal());
            this.CreationDate = reader.ReadDateTime();
            this.PONumber = reader.ReadString();
            this.QuoteType = (QuoteTypes)reader.ReadOptimizedInt32();

            //Bool flags
            ReadBinarySerializationBitFlags(reader.ReadOptimizedBitVector32());
            OpportunityID = reader.ReadString();

            // Only a top-level call closes the reader. A nested call from a parent leaves the
            // reader open so the parent can keep reading after this item.
            if (CalledFromParent == false){ reader.Close(); }
        }

        #endregion BinarySerialization

        // The names 121's quote tree loader (GetQuoteChildren) reads into; QuoteStatus and ErrorMessage are Status and QuoteErrorMessage.
        public Guid ParentQuoteID { get; set; }
        public QuoteStatus QuoteStatus
        {
            get { return Status; }
            set { Status = value; }
        }
        /// <summary>
        /// Freight, ParentQuoteID, LastWebUpdate, LastLayoutUpdate and NeedsAttention are written
        /// by neither serialization form, so they come back at their defaults after a round trip.
        /// </summary>
        public string Freight { get; set; }
        public string ErrorMessage
        {
            get { return QuoteErrorMessage; }
            set { QuoteErrorMessage = value; }
        }
        public DateTime LastWebUpdate { get; set; }
        public DateTime LastLayoutUpdate { get; set; }
        public bool NeedsAttention { get; set; }
    }
}
