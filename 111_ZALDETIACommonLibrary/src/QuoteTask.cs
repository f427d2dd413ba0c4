/*
 * Extends a workflow task with the quote it belongs to, its run-time state (instance number,
 * status, priority, start and completed dates) and quote details, and converts all of that to and
 * from XML and a binary stream. Dates are derived from the base task's day numbers, such as the
 * deadline and end date, by offsetting the stored start date. Clone and both serializers carry
 * SerializationGuid, which link objects use to find a task when its Instance is 0. The XML reader
 * matches elements by name, but the binary reader depends on the exact field order of its writer,
 * so those two must change together.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteTask : WorkflowTask, IComparable<QuoteTask>
    {
        #region Constructors/Destructors

        /// <summary>
        /// Used by loaders before reading XML or binary data; status, priority, dates and flags
        /// stay at their type defaults, while the link lists are always created so ParentLinks and
        /// ChildLinks are never null.
        /// </summary>
        public QuoteTask()
        {
            m_iInstance = 0;
            QuoteID = Guid.Empty;
            ParentLinks = new QuoteWFLinkList();
            ChildLinks = new QuoteWFLinkList();
            LineItemID = Guid.Empty;
        }

        /// <summary>
        /// Copies the template task's definition through the base constructor and resets run-time
        /// state to Inactive, zero progress, no priority and DateTime.MinValue dates, which the XML
        /// writer treats as unset and omits.
        /// </summary>
        public QuoteTask(Guid quote, string quoteNumber, WorkflowTask task)
            : base(task)
        {
            QuoteID = quote;
            QuoteNumber = quoteNumber;
            m_iInstance = 0;
            m_eStatus = QuoteTaskStatuses.Inactive;
            m_fPercentComplete = 0.0f;
            m_dtStartDate = DateTime.MinValue;
            m_dtCompletedDate = DateTime.MinValue;
            m_iPriority = QuoteTaskPriorities.None;
            m_bIsAdHoc = false;
            ParentLinks = new QuoteWFLinkList();
            ChildLinks = new QuoteWFLinkList();
            LineItemID = Guid.Empty;
            IsSilentProcess = false;
        }

        #endregion

        #region IComparable<QuoteTask> Members

        /// <summary>
        /// Orders by deadline date, then priority, then start date; a remaining tie is broken by
        /// Name only when both names parse as integers, so "7" sorts before "12" instead of after
        /// it, and any non-numeric name leaves the result at 0.
        /// </summary>
        public int CompareTo(QuoteTask oOther)
        {
            int retVal = DeadlineDate.CompareTo(oOther.DeadlineDate);
            if (retVal == 0)
            {
                retVal = Priority.CompareTo(oOther.Priority);
            }
            if (retVal == 0)
            {
                retVal = StartDate.CompareTo(oOther.StartDate);
            }
            if (retVal == 0)
            {
                int oThisNum = 0;
                if (int.TryParse(Name, out oThisNum))
                {
                    int thatNum = 0;
                    if (int.TryParse(oOther.Name, out thatNum))
                    {
                        retVal = oThisNum.CompareTo(thatNum);
                    }
                }
            }
            return retVal;
        }

        #endregion

        /// <summary>
        /// Builds a task for another quote from this one's definition and copies its run-time
        /// state. It also gives this task a fresh SerializationGuid and puts the same value on the
        /// copy, so QuoteWFLink.Clone can map each original task to its copy; cloning therefore
        /// changes the source object.
        /// </summary>
        public QuoteTask Clone(Guid quoteID, string quoteNumber)
        {
            QuoteTask retVal = new QuoteTask(quoteID, quoteNumber, this);
            retVal.Status = Status;
            retVal.PercentComplete = PercentComplete;
            retVal.StartDate = StartDate;
            retVal.CompletedDate = CompletedDate;
            retVal.Priority = Priority;
            retVal.IsAdHoc = IsAdHoc;
            retVal.IsSilentProcess = IsSilentProcess;
            retVal.LineItemID = LineItemID;
            SerializationGuid = Guid.NewGuid();
            retVal.SerializationGuid = SerializationGuid;
            return retVal;
        }

        #region Properties

        /// <summary>
        /// An Instance of 0 makes both this task's XML and its links' XML also carry
        /// SerializationGuid, so the task can still be matched without a number.
        /// </summary>
        public int Instance
        {
            get { return m_iInstance; }
            set { m_iInstance = value; }
        }

        public QuoteTaskPriorities Priority
        {
            get { return m_iPriority; }
            set { m_iPriority = value; }
        }

        public Guid QuoteID
        {
            get { return m_guidQuoteID; }
            set { m_guidQuoteID = value; }
        }

        public string QuoteNumber
        {
            get { return m_strQuoteNumber; }
            set { m_strQuoteNumber = value; }
        }

        public float PercentComplete
        {
            get { return m_fPercentComplete; }
            set { m_fPercentComplete = value; }
        }

        /// <summary>
        /// Turns the day-number gap into a date: with StartDay 3 and DeadlineDay 7 the deadline is
        /// four days after StartDate.
        /// </summary>
        public DateTime DeadlineDate
        {
            get { return m_dtStartDate.AddDays(DeadlineDay - StartDay); }
        }

        /// <summary>
        /// The setter drops the time of day, so two tasks starting on the same day compare equal on
        /// start date in CompareTo.
        /// </summary>
        public DateTime StartDate
        {
            get
            {
                return m_dtStartDate;
            }
            set
            {
                m_dtStartDate = value.Date;
            }
        }

        public DateTime CompletedDate
        {
            get
            {
                return m_dtCompletedDate;
            }
            set
            {
                // Same truncation as StartDate, applied to every assignment including those made
                // by the loaders.
                m_dtCompletedDate = value.Date;
            }
        }

        /// <summary>
        /// Counts the start day as day one, so Length 5 with 2 unavailable days ends six days after
        /// StartDate.
        /// </summary>
        public DateTime EndDate
        {
            get
            {
                return m_dtStartDate.AddDays(Length + UnavailableDays - 1);
            }
        }

        public QuoteTaskStatuses Status
        {
            get { return m_eStatus; }
            set { m_eStatus = value; }
        }

        public bool IsAdHoc
        {
            get { return m_bIsAdHoc; }
            set { m_bIsAdHoc = value; }
        }

        public bool IsSilentProcess { get; set; }

        /// <summary>
        /// The private setters keep each list instance fixed for the task's lifetime; callers fill
        /// the lists rather than replacing them.
        /// </summary>
        public QuoteWFLinkList ParentLinks { get; private set; }

        public QuoteWFLinkList ChildLinks { get; private set; }

        public Guid LineItemID { get; set; }

        /// <summary>
        /// Set by Clone on both the original and the copy, and used in place of Instance to match
        /// links to tasks when Instance is 0.
        /// </summary>
        public Guid SerializationGuid { get; set; }

        #region Deserialized Properties

        /// <summary>
        /// Quote-level details carried with the task; they round-trip through both serializations
        /// but no constructor sets them.
        /// </summary>
        public string ClientName { get; set; }

        public string Brand { get; set; }

        public string Territory { get; set; }

        public DateTime SubmissionDate { get; set; }

        public DateTime OriginalSubmissionDate { get; set; }

        public string Comments { get; set; }

        public string QuoteName { get; set; }

        public string ProjectName { get; set; }

        #endregion

        #endregion

        #region Serialization methods

        /// <summary>
        /// Writes a QuoteTask element that wraps the base task's XML and then this class's fields.
        /// Instance, Status and Priority are always written; empty GUIDs, empty strings, MinValue
        /// dates and false flags are left out, and LoadSerialization then keeps whatever the target
        /// object already holds for them. Numbers and dates use the invariant culture so they parse
        /// identically on any machine.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder xml = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(xml, XmlSettingHelper.GetSettings());
            IFormatProvider format = CultureInfo.InvariantCulture;

            writer.WriteStartElement("QuoteTask");
            // Inserted unescaped as child markup; LoadSerialization hands a child named
            // WorkflowTask back to the base loader.
            writer.WriteRaw(base.GetSerialization());

            writer.WriteStartElement("Instance");
            writer.WriteString(m_iInstance.ToString(format));
            writer.WriteEndElement();

            // The GUID is needed only while the task has no instance number;
            // QuoteWFLink.GetSerialization follows the same rule for its task references.
            if (m_iInstance == 0)
            {
                writer.WriteStartElement("SerializationGuid");
                writer.WriteString(this.SerializationGuid.ToString());
                writer.WriteEndElement();
            }

            if (this.QuoteID != Guid.Empty)
            {
                writer.WriteStartElement("QuoteID");
                writer.WriteString(this.QuoteID.ToString());
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(this.QuoteNumber))
            {
                writer.WriteStartElement("QuoteNumber");
                writer.WriteString(this.QuoteNumber);
                writer.WriteEndElement();
            }

            writer.WriteStartElement("Status");
            // Enums are written as integers; the loader accepts either that number or the member
            // name.
            writer.WriteString(Convert.ToInt32(m_eStatus).ToString());
            writer.WriteEndElement();
            if (StartDate != DateTime.MinValue)
            {
                writer.WriteStartElement("StartDate");
                // MinValue marks an unset date and is not written, so the loader leaves that date
                // unchanged.
                writer.WriteString(StartDate.ToString(format));
                writer.WriteEndElement();
            }
            if (CompletedDate != DateTime.MinValue)
            {
                writer.WriteStartElement("CompletedDate");
                writer.WriteString(CompletedDate.ToString(format));
                writer.WriteEndElement();
            }
            writer.WriteStartElement("Priority");
            writer.WriteString(Convert.ToInt32(Priority).ToString());
            writer.WriteEndElement();
            // False flags are omitted, so on a new task a missing element reads back as false.
            if (IsAdHoc)
            {
                writer.WriteStartElement("IsAdHoc");
                writer.WriteString(IsAdHoc.ToString());
                writer.WriteEndElement();
            }

            if (IsSilentProcess)
            {
                writer.WriteStartElement("IsSilentProcess");
                writer.WriteString(IsSilentProcess.ToString());
                writer.WriteEndElement();
            }

            if (this.LineItemID != Guid.Empty)
            {
                writer.WriteStartElement("LineItemID");
                writer.WriteString(this.LineItemID.ToString());
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(ClientName))
            {
                writer.WriteStartElement("ClientName");
                writer.WriteString(ClientName);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(Brand))
            {
                writer.WriteStartElement("Brand");
                writer.WriteString(Brand);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(Territory))
            {
                writer.WriteStartElement("Territory");
                writer.WriteString(Territory);
                writer.WriteEndElement();
            }

            if (this.SubmissionDate != System.DateTime.MinValue)
            {
                writer.WriteStartElement("SubmissionDate");
                writer.WriteString(this.SubmissionDate.ToString(format));
                writer.WriteEndElement();
            }

            if (this.OriginalSubmissionDate != System.DateTime.MinValue)
            {
                writer.WriteStartElement("OriginalSubmissionDate");
                writer.WriteString(this.OriginalSubmissionDate.ToString(format));
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(Comments))
            {
                writer.WriteStartElement("Comments");
                writer.WriteString(Comments);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(this.ProjectName))
            {
                writer.WriteStartElement("ProjectName");
                writer.WriteString(this.ProjectName);
                writer.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(this.QuoteName))
            {
                writer.WriteStartElement("QuoteName");
                writer.WriteString(this.QuoteName);
                writer.WriteEndElement();
            }

            writer.WriteEndElement();

            // Flushing and closing push any buffered output into the StringBuilder before it is
            // read.
            writer.Flush();
            writer.Close();

            return xml.ToString();
        }

        /// <summary>
        /// Loads the state of this Quote Task base on the XML document that is passed in,
        /// this overload will immediately return if there is no data.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            // Null or empty input leaves the task unchanged; malformed XML makes LoadXml throw
            // before any field is touched.
            if (string.IsNullOrEmpty(xml)) return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Loads the state of this Quote Task base on the Xml Node that is passed in,
        /// this overload will immediately return if there is no data.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            // Reads only direct element children and matches them by name, so element order does
            // not matter, unknown names are skipped and absent elements keep the current values.
            if (rootNode == null)
                return;

            IFormatProvider format = CultureInfo.InvariantCulture;
            int i; bool b; DateTime d;
            foreach (XmlNode child in rootNode.ChildNodes)
            {
                if (child.NodeType == XmlNodeType.Element)
                {
                    switch (child.Name)
                    {
                        case "WorkflowTask":
                            base.LoadSerialization(child);
                            break;
                        case "Instance":
                            // Parsed with the invariant culture to match the writer; text that
                            // does not parse keeps the previous value.
                            if (int.TryParse(child.InnerText, NumberStyles.Integer, format, out i))
                                m_iInstance = i;
                            break;
                        case "SerializationGuid":
                            // new Guid throws FormatException on text that is not a GUID, whereas
                            // the TryParse cases here keep the old value silently.
                            this.SerializationGuid = new Guid(child.InnerText);
                            break;
                        case "QuoteID":
                            m_guidQuoteID = new Guid(child.InnerText);
                            break;
                        case "QuoteNumber":
                            m_strQuoteNumber = child.InnerText;
                            break;
                        case "Status":
                            // Numeric text is cast directly, so any integer is accepted even
                            // without a matching member; other text is read as a member name, and
                            // Enum.Parse throws if none matches.
                            if (int.TryParse(child.InnerText, out i))
                                m_eStatus = (QuoteTaskStatuses)i;
                            else
                                m_eStatus = (QuoteTaskStatuses)Enum.Parse(typeof(QuoteTaskStatuses), child.InnerText);
                            break;
                        case "StartDate":
                            // Assigned through the property so any parsed time of day is dropped.
                            if (DateTime.TryParse(child.InnerText, format, DateTimeStyles.None, out d))
                                StartDate = d;
                            break;
                        case "CompletedDate":
                            if (DateTime.TryParse(child.InnerText, format, DateTimeStyles.None, out d))
                                CompletedDate = d;
                            break;
                        case "Priority":
                            if (int.TryParse(child.InnerText, out i))
                                Priority = (QuoteTaskPriorities)i;
                            else
                                Priority = (QuoteTaskPriorities)Enum.Parse(typeof(QuoteTaskPriorities), child.InnerText);
                            break;
                        case "IsAdHoc":
                            // bool.TryParse accepts the "True" text that bool.ToString produces in
                            // the writer.
                            if (bool.TryParse(child.InnerText, out b))
                                m_bIsAdHoc = b;
                            break;
                        case "IsSilentProcess":
                            if (bool.TryParse(child.InnerText, out b))
                                IsSilentProcess = b;
                            break;
                        case "LineItemID":
                            this.LineItemID = new Guid(child.InnerText);
                            break;
                        case "ClientName":
                            this.ClientName = child.InnerText;
                            break;
                        case "Brand":
                            this.Brand = child.InnerText;
                            break;
                        case "Territory":
                            this.Territory = child.InnerText;
                            break;
                        case "SubmissionDate":
                            if (DateTime.TryParse(child.InnerText, format, DateTimeStyles.None, out d))
                                this.SubmissionDate = d;
                            break;
                        case "OriginalSubmissionDate":
                            if (DateTime.TryParse(child.InnerText, format, DateTimeStyles.None, out d))
                                this.OriginalSubmissionDate = d;
                            break;
                        case "Comments":
                            this.Comments = child.InnerText;
                            break;
                        case "QuoteName":
                            this.QuoteName = child.InnerText;
                            break;
                        case "ProjectName":
                            this.ProjectName = child.InnerText;
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        #endregion

        #region Private Member Variables

        /// <summary>
        /// Written first in the binary stream; LoadBinarySerialization throws for any other value.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        private int m_iInstance;
        private Guid m_guidQuoteID;
        private string m_strQuoteNumber;
        private QuoteTaskStatuses m_eStatus;
        private float m_fPercentComplete;
        private QuoteTaskPriorities m_iPriority;
        private bool m_bIsAdHoc;

        private DateTime m_dtStartDate,
                        m_dtCompletedDate;

        #endregion

        #region Serialization methods

        /// <summary>
        /// Writes a version header, then the base task, then every field in a fixed order; unlike
        /// the XML form nothing is skipped. LoadBinarySerialization must read the same fields in
        /// the same order with matching calls, so a change here needs the same change there and a
        /// new version number.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // Passing true marks the base call as nested; the returned bytes come from ReturnData
            // using this call's own flag.
            base.GetBinarySerialization(writer, true);
            writer.WriteOptimized(m_iInstance);
            // SerializationGuid is always stored here, even when Instance is non-zero, unlike in
            // the XML form.
            writer.WriteOptimized(this.SerializationGuid);
            writer.WriteOptimized(m_guidQuoteID);
            writer.WriteOptimized(m_strQuoteNumber);
            writer.WriteOptimized((int)m_eStatus);
            writer.WriteOptimized(m_dtStartDate);
            writer.WriteOptimized(m_dtCompletedDate);
            writer.WriteOptimized((int)m_iPriority);
            writer.Write(m_bIsAdHoc);
            writer.WriteOptimized(LineItemID);
            // Strings and booleans use plain Write while GUIDs, numbers and dates use
            // WriteOptimized; the reader has to pair each with ReadString, ReadBoolean or the
            // matching ReadOptimized call.
            writer.Write(ClientName);
            writer.Write(Brand);
            writer.Write(Territory);
            writer.WriteOptimized(this.SubmissionDate);
            writer.WriteOptimized(OriginalSubmissionDate);
            writer.Write(Comments);
            writer.Write(this.QuoteName);
            writer.Write(this.ProjectName);
            writer.Write(this.IsSilentProcess);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The version is checked before the base data is read, so a stream with another layout
            // throws before any field changes.
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            base.LoadBinarySerialization(reader, true);
            m_iInstance = reader.ReadOptimizedInt32();
            this.SerializationGuid = reader.ReadOptimizedGuid();
            m_guidQuoteID = reader.ReadOptimizedGuid();
            m_strQuoteNumber = reader.ReadOptimizedString();
            m_eStatus = (QuoteTaskStatuses)reader.ReadOptimizedInt32();
            // Routed through the setters, so loaded dates lose any time component.
            StartDate = reader.ReadOptimizedDateTime();
            CompletedDate = reader.ReadOptimizedDateTime();
            m_iPriority = (QuoteTaskPriorities)reader.ReadOptimizedInt32();
            m_bIsAdHoc = reader.ReadBoolean();
            LineItemID = reader.ReadOptimizedGuid();
            ClientName = reader.ReadString();
            Brand = reader.ReadString();
            Territory = reader.ReadString();
            SubmissionDate = reader.ReadOptimizedDateTime();
            OriginalSubmissionDate = reader.ReadOptimizedDateTime();
            Comments = reader.ReadString();
            QuoteName = reader.ReadString();
            ProjectName = reader.ReadString();
            IsSilentProcess = reader.ReadBoolean();

            // Only a top-level call closes the reader; nested calls leave it open for the caller's
            // remaining reads.
            if (!CalledFromParent)
                reader.Close();
        }

        #endregion
    }
}
