/*
 * Carries what a project grid shows for one quote: IDs, names, the quote number, statuses, flags,
 * dates and extra typed display values. QuoteNumber keeps a cached numeric key in QuoteNumberInt,
 * which is cleared each time the number is set. Binary serialization (version 2) writes the scalar
 * values in a fixed order, nests the OtherDisplayValues list in the same stream, and packs the six
 * boolean properties into a named bit-flag collection that is written last. Loading must read
 * everything back in the same order with the matching optimized or plain reader call.
 */
using System;
using System.Text;
using System.Data.SqlClient;

using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class ProjectGridDisplayQuoteInfo : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 2;

        /// <summary>
        /// Cache for QuoteNumberInt; long.MinValue means it has not been worked out yet. Before
        /// QuoteNumber is ever set it is 0, and the getter returns 0.
        /// </summary>
        private long m_iQuoteNumberInt;
        private String m_sQuoteNumber;


        public ProjectGridDisplayQuoteInfo()
        {
            // Created here so that binary writing and loading, which call into it directly, always
            // have a list to use.
            OtherDisplayValues = new DisplayValueList();
        }

        public Guid QuoteID { get; set; }

        public Guid ParentQuoteID { get; set; }
        public bool HasChildQuotes { get; set; }
        public String ProjectName { get; set; }
        public String QuoteName { get; set; }
        public String QuoteNumber
        {
            get
            {
                return m_sQuoteNumber;
            }
            set
            {
                m_sQuoteNumber = value;
                // Clears the cached numeric key so the next QuoteNumberInt read works it out again
                // from the new text.
                m_iQuoteNumberInt = long.MinValue;
            }
        }
        /// <summary>
        /// Text that parses as an int is used as-is, so "1234" gives 1234. Other text keeps only
        /// its digits and adds them to int.MaxValue, so such numbers fall after all plain ones:
        /// "Q-12" gives 2147483647 + 12 = 2147483659. Null or empty text returns 0 without caching.
        /// </summary>
        public long QuoteNumberInt
        {
            get
            {
                if (m_iQuoteNumberInt == long.MinValue)
                {
                    if (QuoteNumber != null && QuoteNumber.Length > 0)
                    {
                        int iTempResult = 0;
                        if (int.TryParse(this.QuoteNumber, out iTempResult))
                        {
                            m_iQuoteNumberInt = iTempResult;
                        }
                        else
                        {
                            //since it's not an integer we'll strip off any characters and then convert that to 
                            //an integer.  Then set it greater than the maximum value that int32 can support
                            StringBuilder stbBuild = new StringBuilder();
                            for (int i = 0; i < this.QuoteNumber.Length; i++)
                            {
                                if (Char.IsNumber(this.QuoteNumber[i]))
                                {
                                    stbBuild.Append(this.QuoteNumber[i]);
                                }
                                // Runs after every character, so the cache holds the longest run
                                // of digits seen so far that still fits an int. Text with no
                                // digits leaves the cache at long.MinValue, which is then returned
                                // and worked out again on the next read.
                                if (int.TryParse(stbBuild.ToString(), out iTempResult))
                                {
                                    m_iQuoteNumberInt = ((long)int.MaxValue + iTempResult);
                                }
                            }
                        }
                        return m_iQuoteNumberInt;
                    }
                    return 0;
                }
                else
                {
                    return m_iQuoteNumberInt;
                }
            }
        }

        public QuoteStatus QuoteStatus { get; set; }

        public ScheduledStatus ManufacturingStatus { get; set; }

        public ChildQuoteTypes ChildType { get; set; }

        public QuoteErrors QuoteError { get; set; }

        public QuoteFlags QuoteFlag { get; set; }

        public int Dirty { get; set; }

        public bool ReadOnly { get; set; }

        public bool IsInvoiced { get; set; }

        public bool HasLinesThatHaveNotBeenOrdered { get; set; }

        public bool HasNoManufacturerLines { get; set; }

        public DateTime EarliestLRD { get; set; }

        public bool AllLinesPastLRD { get; set; }

        public DisplayValueList OtherDisplayValues { get; set; }

        public int GridLevel { get; set; }

        public int WorkflowQueueStatus { get; set; }

        /// <summary>
        /// Not part of the binary serialization, so it is null after a round trip.
        /// </summary>
        public System.Drawing.Image CustomImage { get; set; }

        #region BinarySerialization

        /// <summary>
        /// Enums are written as ints. ParentQuoteID uses the optimized Guid form and QuoteID the
        /// plain one, and LoadBinarySerialization must mirror each choice. The boolean properties
        /// go last, inside a bit-flag collection.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            //method version
            writer.WriteOptimized(m_iBinarySerializeVersion);

            //start binary serialization
            writer.WriteOptimized(Convert.ToInt32(ChildType));
            writer.WriteOptimized(Dirty);
            writer.Write(EarliestLRD);
            writer.WriteOptimized(GridLevel);
            // The nested list is written into this same writer at this position and read back at
            // the same position.
            OtherDisplayValues.GetBinarySerialization(writer);
            writer.WriteOptimized(ParentQuoteID);
            writer.Write(ProjectName);
            writer.WriteOptimized(Convert.ToInt32(QuoteError));
            writer.WriteOptimized(Convert.ToInt32(QuoteFlag));
            writer.Write(QuoteID);
            writer.Write(QuoteName);
            writer.Write(QuoteNumber);
            writer.WriteOptimized(Convert.ToInt32(ManufacturingStatus));
            writer.WriteOptimized(Convert.ToInt32(QuoteStatus));
            writer.WriteOptimized(WorkflowQueueStatus);
            GetBinarySerializationBitFlags().GetBinarySerialization(writer);
            return SerializationWriter.ReturnData(writer, calledFromParent);
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            ChildType = (ChildQuoteTypes)reader.ReadOptimizedInt32();
            Dirty = reader.ReadOptimizedInt32();
            EarliestLRD = reader.ReadDateTime();
            GridLevel = reader.ReadOptimizedInt32();
            OtherDisplayValues.LoadBinarySerialization(reader);
            ParentQuoteID = reader.ReadOptimizedGuid();
            ProjectName = reader.ReadString();
            QuoteError = (QuoteErrors)reader.ReadOptimizedInt32();
            QuoteFlag = (QuoteFlags)reader.ReadOptimizedInt32();
            QuoteID = reader.ReadGuid();
            QuoteName = reader.ReadString();
            // Setting QuoteNumber through the property also clears the cached numeric key.
            QuoteNumber = reader.ReadString();
            ManufacturingStatus = (ScheduledStatus)reader.ReadOptimizedInt32();
            QuoteStatus = (QuoteStatus)reader.ReadOptimizedInt32();
            WorkflowQueueStatus = reader.ReadOptimizedInt32();
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();
            flags.LoadBinarySerialization(reader);
            ReadBinarySerializationBitFlags(flags);
            if (!calledFromParent)
                reader.Close();
        }
        /// <summary>
        /// The key names here must match the keys ReadBinarySerializationBitFlags reads.
        /// </summary>
        private FENMEROBitContainerCollection GetBinarySerializationBitFlags()
        {
            return new FENMEROBitContainerCollection()
            {
                {"AllLinesPastLRD", AllLinesPastLRD},
                {"HasChildQuotes", HasChildQuotes},
                {"HasLinesThatHaveNotBeenOrdered", HasLinesThatHaveNotBeenOrdered},
                {"HasNoManufacturerLines", HasNoManufacturerLines},
                {"IsInvoiced", IsInvoiced},
                {"ReadOnly", ReadOnly}
            };
        }
        private void ReadBinarySerializationBitFlags(FENMEROBitContainerCollection flags)
        {
            AllLinesPastLRD = flags["AllLinesPastLRD"];
            HasChildQuotes = flags["HasChildQuotes"];
            HasLinesThatHaveNotBeenOrdered = flags["HasLinesThatHaveNotBeenOrdered"];
            HasNoManufacturerLines = flags["HasNoManufacturerLines"];
            IsInvoiced = flags["IsInvoiced"];
            ReadOnly = flags["ReadOnly"];
        }
        #endregion
    }
}
