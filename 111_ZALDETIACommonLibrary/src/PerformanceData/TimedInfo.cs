/*
 * Records one timed transaction and round-trips it through XML. The constructor gives every
 * property a default, and GetSerialization writes a child element under a TimedInfo element only
 * for properties that differ from those defaults; CreationTime is the exception and is always
 * written. LoadSerialization(XmlNode) looks each child up by name and overwrites only the
 * properties it finds. A reload therefore reproduces the object only when loaded into a freshly
 * constructed instance, because absent elements leave whatever value the target already held.
 * Clone copies every property one by one, so any new property must be added to the constructor,
 * Clone and both serialization methods.
 */
#region Using Directives

using System;

using System.Globalization;


using System.Xml;

#endregion

namespace ZALDETIA.CommonLibrary.PerformanceData
{
    /// <summary>
    /// The TimedInfo object stores data about a transaction that was logged for
    /// the Configurator Performance Monitor System.
    /// </summary>
    public class TimedInfo
    {
        #region Private Fields

        /// <summary>
        /// The type of operation performed.
        /// </summary>
        private TimedInfoOperation m_eOperation;

        /// <summary>
        /// The number of seconds it took to run the transaction.
        /// </summary>
        private double m_dDuration;

        /// <summary>
        /// The type of Configurator used.
        /// </summary>
        private ConfiguratorTypes m_oConfiguratorType;

        /// <summary>
        /// Backing field for UserType, whose constructor default is UserTypes.Internal.
        /// </summary>
        private UserTypes m_eUserType;
        #endregion

        #region Public Properties

        /// <summary>
        /// The type of operation performed.
        /// </summary>
        public TimedInfoOperation Operation
        {
            get { return m_eOperation; }
            set { m_eOperation = value; }
        }

        /// <summary>
        /// The number of seconds it took to run the transaction.
        /// </summary>
        public double Duration
        {
            get { return m_dDuration; }
            set { m_dDuration = value; }
        }

        /// <summary>
        /// The minimum duration of the operations in milliseconds.
        /// </summary>
        public double? DurationMin { get; set; }

        /// <summary>
        /// The maximum duration of the operations in milliseconds.
        /// </summary>
        public double? DurationMax { get; set; }

        /// <summary>
        /// Backing field for NumberRecords; GetSerialization writes it only when above zero, so
        /// zero or a negative count reloads as the constructor's 0.
        /// </summary>
        private int m_iNumberRecords;
        /// <summary>
        /// Gets or sets the summmed number of records.
        /// </summary>
        /// <value>The summmed number of records.</value>
        public int NumberRecords
        {
            get { return m_iNumberRecords; }
            set { m_iNumberRecords = value; }
        }


        /// <summary>
        /// The type of Configurator used.
        /// </summary>
        public ConfiguratorTypes ConfiguratorType
        {
            get { return m_oConfiguratorType; }
            set { m_oConfiguratorType = value; }
        }

        /// <summary>
        /// Left out of the XML when it is UserTypes.Internal, the constructor default, so an absent
        /// UserType element on a fresh instance means Internal.
        /// </summary>
        public UserTypes UserType
        {
            get { return m_eUserType; }
            set { m_eUserType = value; }
        }
        private bool m_bLocalOperation;
        /// <summary>
        /// Gets or sets a value indicating whether [local operation].
        /// </summary>
        /// <value><c>true</c> if [local operation]; otherwise, <c>false</c>.</value>
        public bool LocalOperation
        {
            get { return m_bLocalOperation; }
            set { m_bLocalOperation = value; }
        }


        /// <summary>
        /// Free text; null and empty are both omitted from the XML, and a fresh instance reloads
        /// either as string.Empty.
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// Identifier of the configurator session.
        /// </summary>
        public Guid ConfiguratorSessionID { get; set; }

        /// <summary>
        /// The timestamp.
        /// </summary>
        public DateTime CreationTime { get; set; }

        /// <summary>
        /// Boolean indicating whether the new configurator was used. 
        /// </summary>
        public bool NewConfiguratorUsed { get; set; }

        /// <summary>
        /// The brand ID.
        /// </summary>
        public int? BrandID { get; set; }
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="TimedInfo"/> class.
        /// </summary>
        public TimedInfo()
        {
            // Each default below matches the value GetSerialization treats as not worth writing,
            // so an omitted element reloads as this same value.
            Operation = TimedInfoOperation.None;
            Duration = 0;
            DurationMax = null;
            DurationMin = null;
            NumberRecords = 0;
            ConfiguratorType = ConfiguratorTypes.ErrorCode;
            UserType = UserTypes.Internal;
            LocalOperation = true;
            ConfiguratorSessionID = Guid.Empty;
            Description = string.Empty;
            // Stamped with the local clock at construction, which is why GetSerialization always
            // writes it: an omitted value would otherwise reload as the load time.
            CreationTime = DateTime.Now;
            NewConfiguratorUsed = false;
            BrandID = default(int?);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Get a copy of this TimedInfo.
        /// </summary>
        /// <returns></returns>
        public TimedInfo Clone()
        {
            // Constructing first sets CreationTime to now, but the assignment below overwrites it,
            // so the clone keeps the source's timestamp.
            TimedInfo TI = new TimedInfo();
            TI.Operation = Operation;
            TI.Duration = Duration;
            TI.DurationMin = DurationMin;
            TI.DurationMax = DurationMax;

            TI.NumberRecords = NumberRecords;
            TI.ConfiguratorType = ConfiguratorType;
            TI.UserType = UserType;
            TI.LocalOperation = LocalOperation;
            TI.ConfiguratorSessionID = ConfiguratorSessionID;
            // Strings are immutable, so sharing the Description reference does not tie the clone
            // to the source.
            TI.Description = Description;
            TI.CreationTime = CreationTime;
            TI.NewConfiguratorUsed = NewConfiguratorUsed;
            TI.BrandID = BrandID;

            return TI;
        }
        /// <summary>
        /// Gets the serialization.
        /// </summary>
        /// <param name="oWriter">The o writer.</param>
        public void GetSerialization(XmlWriter oWriter)
        {
            // Example: a fresh instance with only Duration = 2.5 writes a TimedInfo element
            // holding a Duration element of 2.5 and a CreationTime element, nothing else.
            oWriter.WriteStartElement("TimedInfo");

            if(Operation != TimedInfoOperation.None)
            {
                oWriter.WriteStartElement("Operation");
                // Enums are written as their integer value in invariant culture, so the XML
                // depends neither on member names nor on the thread culture.
                oWriter.WriteString(((int)Operation).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // Zero and negative durations are skipped; on a fresh instance both reload as 0.
            if(Duration > 0)
            {
                oWriter.WriteStartElement("Duration");
                oWriter.WriteString(Duration.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // Nullable bounds are written whenever set, including a value of 0, so null and 0 stay
            // distinguishable after a reload.
            if (DurationMax.HasValue)
            {
                oWriter.WriteStartElement("DurationMax");
                oWriter.WriteString(DurationMax.Value.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (DurationMin.HasValue)
            {
                oWriter.WriteStartElement("DurationMin");
                oWriter.WriteString(DurationMin.Value.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (NumberRecords > 0)
            {
                oWriter.WriteStartElement("NumberRecords");
                oWriter.WriteString(NumberRecords.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if (ConfiguratorType != ConfiguratorTypes.ErrorCode)
            {
                oWriter.WriteStartElement("ConfiguratorType");
                oWriter.WriteString(((int)ConfiguratorType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            if(UserType != UserTypes.Internal)
            {
                oWriter.WriteStartElement("UserType");
                oWriter.WriteString(((int)UserType).ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            // Written only when false, as bool.ToString() gives it ("False"); Convert.ToBoolean
            // reads that text back case-insensitively.
            if (LocalOperation == false)
            {
                oWriter.WriteStartElement("LocalOperation");
                oWriter.WriteString(LocalOperation.ToString());
                oWriter.WriteEndElement();
            }

            if (ConfiguratorSessionID != Guid.Empty)
            {
                oWriter.WriteStartElement("ConfiguratorSessionID");
                // Guid.ToString() gives the hyphenated 32-digit form, which the Guid(string)
                // constructor in LoadSerialization parses.
                oWriter.WriteString(ConfiguratorSessionID.ToString());
                oWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(Description))
            {
                oWriter.WriteStartElement("Description");
                oWriter.WriteString(Description);
                oWriter.WriteEndElement();
            }
            if (NewConfiguratorUsed)
            {
                oWriter.WriteStartElement("NewConfiguratorUsed");
                oWriter.WriteString(NewConfiguratorUsed.ToString());
                oWriter.WriteEndElement();
            }

            // Written unconditionally. The invariant culture's general date format keeps whole
            // seconds only, so a reloaded CreationTime loses fractional seconds and comes back
            // with an unspecified DateTimeKind.
            oWriter.WriteStartElement("CreationTime");
            oWriter.WriteString(CreationTime.ToString(CultureInfo.InvariantCulture));
            oWriter.WriteEndElement();

            if (BrandID.HasValue)
            {
                oWriter.WriteStartElement("BrandID");
                oWriter.WriteString(BrandID.Value.ToString(CultureInfo.InvariantCulture));
                oWriter.WriteEndElement();
            }
            
            // Closes the TimedInfo element; each child opened above is closed inside its own
            // branch, so the writer returns to the caller's nesting level.
            oWriter.WriteEndElement();
        }
        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="serialization">The serialization.</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument oDoc = new XmlDocument();
            // LoadXml throws XmlException on malformed text before any property has changed.
            oDoc.LoadXml(serialization);

            // The root element must be the TimedInfo element itself, because the child lookups in
            // the node overload are relative to the node passed in.
            LoadSerialization(oDoc.DocumentElement);
        }
        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="node">The node.</param>
        public void LoadSerialization(XmlNode node)
        {
            // Each lookup is a relative XPath for a direct child of that name; the first match
            // wins if names repeat, and reading order need not match writing order.
            XmlNode n = node.SelectSingleNode("Operation");
            // The cast accepts any integer without checking that it names a defined member.
            // Malformed text throws FormatException, leaving properties already read in this call
            // changed.
            if (n != null) Operation = (TimedInfoOperation)Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("Duration");
            if (n != null) Duration = Convert.ToDouble(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("DurationMin");
            // DurationMin and DurationMax are set only when their elements exist, so a fresh
            // instance keeps null for a bound that was never written.
            if (n != null) DurationMin = Convert.ToDouble(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("DurationMax");
            if (n != null) DurationMax = Convert.ToDouble(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("NumberRecords");
            if (n != null) NumberRecords = Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("ConfiguratorType");
            if (n != null) ConfiguratorType = (ConfiguratorTypes)Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("UserType");
            if (n != null) UserType = (UserTypes)Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("LocalOperation");
            if (n != null) LocalOperation = Convert.ToBoolean(n.InnerText);

            n = node.SelectSingleNode("ConfiguratorSessionID");
            // A missing element keeps the current ID; a present one must parse as a Guid or the
            // constructor throws.
            if (n != null) ConfiguratorSessionID = new Guid(n.InnerText);

            n = node.SelectSingleNode("Description");
            if (n != null) Description = n.InnerText;

            n = node.SelectSingleNode("CreationTime");
            // Parsed with the invariant culture to match the format written by GetSerialization.
            if (n != null) CreationTime = Convert.ToDateTime(n.InnerText, CultureInfo.InvariantCulture);

            n = node.SelectSingleNode("NewConfiguratorUsed");
            if (n != null) NewConfiguratorUsed = Convert.ToBoolean(n.InnerText);

            n = node.SelectSingleNode("BrandID");
            if (n != null) BrandID = Convert.ToInt32(n.InnerText, CultureInfo.InvariantCulture);
        }

        #endregion
    }
}
