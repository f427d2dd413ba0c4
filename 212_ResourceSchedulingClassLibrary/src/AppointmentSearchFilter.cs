/*
 * Holds a set of optional appointment and quote search criteria and converts them to and from two
 * forms: an XML string, and a binary stream written and read through the base class's writer and
 * reader hooks. A criterion counts as unset when it is a null nullable, a null or empty string, or
 * Guid.Empty for the two shipping IDs, and IsEmpty tests these. The XML writer leaves out unset
 * criteria. The XML loader changes only the properties whose element is present, so loading onto a
 * filled instance keeps its other values. The binary form writes every field in a fixed order,
 * with a presence flag in front of each nullable value. LoadBinarySerialization must read the
 * fields back in exactly that order and under the same version number.
 */
using System;
using System.Globalization;
using System.Text;
using System.Xml;

namespace ResourceSchedulingClassLibrary
{
    public class AppointmentSearchFilter : ZALDETIA.CommonLibrary.WELLERIABinarySerialization
    {
        /// <summary>
        /// The binary writer puts this value first, and the binary loader throws if the first value
        /// it reads differs. Any change to field order or field types in the two binary methods
        /// must be made on both sides together.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        #region Enumerations
        /// <summary>
        /// The first eight names take the values 0 to 7, so All is 0 and UnconfirmedAppointments is
        /// 7. The later names are aliases that share those values: Completed is the same value as
        /// HasOnlyCompletedAppointments, which is 4. Both serialized forms store only the integer,
        /// so an alias and its target cannot be told apart after a round trip.
        /// </summary>
        public enum QuoteAppointmentStatus
        {
            All,
            NoAppointmentsScheduled,
            HasUnscheduledAppointments,
            HasAppointmentsRemaining,
            HasOnlyCompletedAppointments,
            HasNoCompletedAppointments,
            HasAnyCompletedAppointments,
            UnconfirmedAppointments,
            Incomplete = HasAppointmentsRemaining,
            NotCompleted = HasNoCompletedAppointments,
            Completed = HasOnlyCompletedAppointments,
            Unscheduled = HasUnscheduledAppointments,
            NotScheduled = NoAppointmentsScheduled,
            CompletedApptAPLVersion = HasAnyCompletedAppointments,
            Unconfirmed = UnconfirmedAppointments
        }
        #endregion

        #region Constructors
        /// <summary>
        /// Leaves every criterion unset, so IsEmpty returns true. QuoteNumber starts as an empty
        /// string rather than null. QuoteTaskStatus is not assigned here and keeps its default of
        /// null.
        /// </summary>
        public AppointmentSearchFilter()
        {
            ClientName = null;
            ClientIntegration = null;
            AppointmentType = null;
            ShipFrom = null;
            ShipTo = null;
            QuoteApptStatus = null;
            UserID = null;
            UserContext = null;
            AppointmentFrom = null;
            AppointmentTo = null;
            ShippingBranchID = Guid.Empty;
            ShippingZoneID = Guid.Empty;
            QuoteNumber = String.Empty;
            TouchTimeComponentID = null;
            TouchTimeProblemID = null;
            TouchTimeRateTypeID = null;
            TouchTimeServiceID = null;
        }

        /// <summary>
        /// Sets every criterion, so AppointmentFrom and the other nullable properties all gain a
        /// value and IsEmpty returns false. The ClientIntegrationID argument is stored in
        /// ClientIntegration. QuoteTaskStatus is not a parameter and stays null.
        /// </summary>
        public AppointmentSearchFilter(
              string ClientName
            , string ClientIntegrationID
            , AppointmentType AppointmentType
            , DateTime ShipFrom
            , DateTime ShipTo
            , QuoteAppointmentStatus QuoteAppointmentStatus
            , System.Guid UserID
            , int UserContext
            , DateTime AppointmentFrom
            , DateTime AppointmentTo
            , Guid ShippingZoneID
            , Guid ShippingBranchID
            , String QuoteNumber
            , int TouchTimeComponentID
            , int TouchTimeProblemID
            , int TouchTimeRateTypeID
            , int TouchTimeServiceID
            )
        {
            this.ClientName = ClientName;
            ClientIntegration = ClientIntegrationID;
            this.AppointmentType = AppointmentType;
            this.ShipFrom = ShipFrom;
            this.ShipTo = ShipTo;
            QuoteApptStatus = QuoteAppointmentStatus;
            this.UserID = UserID;
            this.UserContext = UserContext;
            this.AppointmentFrom = AppointmentFrom;
            this.AppointmentTo = AppointmentTo;
            this.ShippingBranchID = ShippingBranchID;
            this.ShippingZoneID = ShippingZoneID;
            this.QuoteNumber = QuoteNumber;
            this.TouchTimeComponentID = TouchTimeComponentID;
            this.TouchTimeProblemID = TouchTimeProblemID;
            this.TouchTimeRateTypeID = TouchTimeRateTypeID;
            this.TouchTimeServiceID = TouchTimeServiceID;
        }
        #endregion

        #region Properites
        /// <summary>
        /// Returns false as soon as any criterion is set and true only when none is. There are two
        /// special cases: an AppointmentType whose integer value is -1 counts as unset, and so does
        /// a QuoteApptStatus of All. UserContext is not tested, so a filter with only UserContext
        /// set still reports empty.
        /// </summary>
        public Boolean IsEmpty
        {
            get
            {
                if (AppointmentFrom.HasValue)
                    return false;

                if (AppointmentTo.HasValue)
                    return false;

                // A stored value of -1 is treated as no type. GetBinarySerialization likewise
                // writes any negative type as absent.
                if (AppointmentType.HasValue && Convert.ToInt32(AppointmentType.Value) != -1)
                    return false;

                // Whitespace-only text counts as unset here. GetSerialization tests with
                // IsNullOrEmpty instead, so a value of "  " is still written to the XML.
                if (!String.IsNullOrWhiteSpace(ClientIntegration))
                    return false;

                if (!String.IsNullOrWhiteSpace(ClientName))
                    return false;

                // All is treated as no status filter, but a stored All is still written by both
                // serializers.
                if (QuoteApptStatus.HasValue && QuoteApptStatus.Value != AppointmentSearchFilter.QuoteAppointmentStatus.All)
                    return false;

                if (!String.IsNullOrWhiteSpace(QuoteNumber))
                    return false;

                if (QuoteTaskStatus.HasValue)
                    return false;

                if (ShipFrom.HasValue)
                    return false;

                // The two shipping IDs are plain Guids rather than nullables, so Guid.Empty is the
                // only marker for unset.
                if (ShippingBranchID != Guid.Empty)
                    return false;

                if (ShippingZoneID != Guid.Empty)
                    return false;

                if (ShipTo.HasValue)
                    return false;

                if (TouchTimeComponentID.HasValue)
                    return false;

                if (TouchTimeProblemID.HasValue)
                    return false;

                if (TouchTimeRateTypeID.HasValue)
                    return false;

                if (TouchTimeServiceID.HasValue)
                    return false;

                if (UserID.HasValue)
                    return false;

                return true;
            }
        }

        public AppointmentType? AppointmentType { get; set; }

        public String ClientName { get; set; }

        public String ClientIntegration { get; set; }

        public DateTime? ShipFrom { get; set; }

        public DateTime? ShipTo { get; set; }

        public QuoteAppointmentStatus? QuoteApptStatus { get; set; }

        public Guid? UserID { get; set; }

        public int? UserContext { get; set; }

        public DateTime? AppointmentFrom { get; set; }

        public DateTime? AppointmentTo { get; set; }

        /// <summary>
        /// Not nullable. Guid.Empty means no zone filter, and the XML writer leaves the element out
        /// for it.
        /// </summary>
        public Guid ShippingZoneID { get; set; }

        public Guid ShippingBranchID { get; set; }

        /// <summary>
        /// Neither constructor sets this property. It gets a value only from direct assignment or
        /// from one of the load methods.
        /// </summary>
        public ZALDETIA.CommonLibrary.QuoteTaskStatuses? QuoteTaskStatus { get; set; }

        public String QuoteNumber { get; set; }

        public int? TouchTimeServiceID { get; set; }

        public int? TouchTimeProblemID { get; set; }

        public int? TouchTimeComponentID { get; set; }

        public int? TouchTimeRateTypeID { get; set; }
        #endregion

        #region Public Methods
        /// <summary>
        /// Builds the XML into a StringBuilder, using writer settings from the shared helper. It
        /// writes one child element under the root for each set criterion, in a fixed order. Enums
        /// are written as integer text, dates in invariant-culture form, and Guids in default
        /// string form. For example, a filter with only ClientName "A1" and QuoteNumber "Q7"
        /// produces a root holding just a ClientName element and a QuoteNumber element.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(builder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

            writer.WriteStartElement("AppointmentSearchFilter");

            if (AppointmentType.HasValue)
            {
                writer.WriteStartElement("AppointmentType");
                // The fallback passed to GetValueOrDefault is never used, because HasValue was
                // checked first. The enum is written as its integer, so 2 is written rather than a
                // name.
                writer.WriteString(Convert.ToInt32(AppointmentType.GetValueOrDefault(ResourceSchedulingClassLibrary.AppointmentType.AdHoc)).ToString());
                writer.WriteEndElement();
            }

            // The string criteria are tested with IsNullOrEmpty, so whitespace-only text is
            // written even though IsEmpty ignores it.
            if (!String.IsNullOrEmpty(ClientIntegration))
            {
                writer.WriteStartElement("ClientIntegrationID");
                writer.WriteString(ClientIntegration);
                writer.WriteEndElement();
            }

            if (!String.IsNullOrEmpty(ClientName))
            {
                writer.WriteStartElement("ClientName");
                writer.WriteString(ClientName);
                writer.WriteEndElement();
            }

            if (QuoteApptStatus.HasValue)
            {
                writer.WriteStartElement("QuoteApptStatus");
                writer.WriteString(Convert.ToInt32(QuoteApptStatus.GetValueOrDefault(QuoteAppointmentStatus.All)).ToString());
                writer.WriteEndElement();
            }

            if (ShipFrom.HasValue)
            {
                writer.WriteStartElement("ShipFrom");
                // The invariant-culture date text is parsed back with the same culture in
                // LoadSerialization, so the round trip does not depend on the thread's culture.
                // The invariant general format keeps whole seconds only, so any fractional part is
                // not restored.
                writer.WriteString(ShipFrom.GetValueOrDefault(DateTime.MinValue).ToString(CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            if (ShipTo.HasValue)
            {
                writer.WriteStartElement("ShipTo");
                writer.WriteString(ShipTo.GetValueOrDefault(DateTime.MinValue).ToString(CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            if (UserID.HasValue)
            {
                writer.WriteStartElement("UserID");
                // A UserID that holds Guid.Empty is written here, but LoadSerialization skips
                // Guid.Empty and leaves UserID unchanged.
                writer.WriteString(UserID.GetValueOrDefault(Guid.Empty).ToString());
                writer.WriteEndElement();
            }

            if (UserContext.HasValue)
            {
                writer.WriteStartElement("UserContext");
                // Negative values are written, but LoadSerialization ignores them. A UserContext
                // of -1 therefore does not come back after a round trip.
                writer.WriteString(UserContext.GetValueOrDefault(-1).ToString());
                writer.WriteEndElement();
            }

            if (AppointmentFrom.HasValue)
            {
                writer.WriteStartElement("AppointmentFrom");
                writer.WriteString(AppointmentFrom.GetValueOrDefault(DateTime.MinValue).ToString(CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            if (AppointmentTo.HasValue)
            {
                writer.WriteStartElement("AppointmentTo");
                writer.WriteString(AppointmentTo.GetValueOrDefault(DateTime.MinValue).ToString(CultureInfo.InvariantCulture));
                writer.WriteEndElement();
            }

            // Guid.Empty marks an unset shipping ID, so no element is written for it.
            if (ShippingBranchID != Guid.Empty)
            {
                writer.WriteStartElement("ShippingBranchID");
                writer.WriteString(ShippingBranchID.ToString());
                writer.WriteEndElement();
            }

            if (ShippingZoneID != Guid.Empty)
            {
                writer.WriteStartElement("ShippingZoneID");
                writer.WriteString(ShippingZoneID.ToString());
                writer.WriteEndElement();
            }

            if (QuoteTaskStatus.HasValue)
            {
                writer.WriteStartElement("QuoteTaskStatus");
                writer.WriteString(Convert.ToInt32(QuoteTaskStatus.GetValueOrDefault(default(ZALDETIA.CommonLibrary.QuoteTaskStatuses))).ToString());
                writer.WriteEndElement();
            }

            if (!String.IsNullOrEmpty(QuoteNumber))
            {
                writer.WriteStartElement("QuoteNumber");
                writer.WriteString(QuoteNumber);
                writer.WriteEndElement();
            }

            if (TouchTimeComponentID.HasValue)
            {
                writer.WriteStartElement("TouchTimeComponentID");
                writer.WriteString(TouchTimeComponentID.Value.ToString());
                writer.WriteEndElement();
            }

            if (TouchTimeProblemID.HasValue)
            {
                writer.WriteStartElement("TouchTimeProblemID");
                writer.WriteString(TouchTimeProblemID.Value.ToString());
                writer.WriteEndElement();
            }

            if (TouchTimeRateTypeID.HasValue)
            {
                writer.WriteStartElement("TouchTimeRateTypeID");
                writer.WriteString(TouchTimeRateTypeID.Value.ToString());
                writer.WriteEndElement();
            }

            if (TouchTimeServiceID.HasValue)
            {
                writer.WriteStartElement("TouchTimeServiceID");
                writer.WriteString(TouchTimeServiceID.Value.ToString());
                writer.WriteEndElement();
            }

            // Closes the root element. Flush must come before the builder is read, or the buffered
            // tail of the XML would be missing from the returned string.
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return builder.ToString();
        }

        /// <summary>
        /// Parses the whole string into a document and then hands its root element to the node
        /// overload. Malformed XML makes LoadXml throw before any property is changed.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);

            LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Looks up each criterion by child element name under the given node. A missing element
        /// leaves its property as it was, and a present one overwrites it. Bad number, date or Guid
        /// text throws, and any properties already assigned earlier in this method stay changed.
        /// Dates equal to DateTime.MinValue, a UserID of Guid.Empty and a negative UserContext are
        /// skipped rather than stored.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            XmlNode parsedNode;
            DateTime dtTest;

            parsedNode = node.SelectSingleNode("AppointmentType");
            if (parsedNode != null)
                AppointmentType = (ResourceSchedulingClassLibrary.AppointmentType)Convert.ToInt32(parsedNode.InnerText);

            parsedNode = node.SelectSingleNode("ClientIntegrationID");
            if (parsedNode != null)
                ClientIntegration = parsedNode.InnerText;

            parsedNode = node.SelectSingleNode("ClientName");
            if (parsedNode != null)
                ClientName = parsedNode.InnerText;

            parsedNode = node.SelectSingleNode("QuoteApptStatus");
            if (parsedNode != null)
                QuoteApptStatus = (QuoteAppointmentStatus)Convert.ToInt32(parsedNode.InnerText);

            parsedNode = node.SelectSingleNode("ShipFrom");
            if (parsedNode != null)
            {
                // Text that reads back as DateTime.MinValue is discarded, so an element holding
                // that value leaves ShipFrom as it was instead of setting it.
                dtTest = Convert.ToDateTime(parsedNode.InnerText, CultureInfo.InvariantCulture);
                if (dtTest != DateTime.MinValue)
                    ShipFrom = dtTest;
            }

            parsedNode = node.SelectSingleNode("ShipTo");
            if (parsedNode != null)
            {
                dtTest = Convert.ToDateTime(parsedNode.InnerText, CultureInfo.InvariantCulture);
                if (dtTest != DateTime.MinValue)
                    ShipTo = dtTest;
            }

            parsedNode = node.SelectSingleNode("UserID");
            if (parsedNode != null)
            {
                // The Guid constructor throws FormatException on text that is not a Guid.
                Guid guTest = new Guid(parsedNode.InnerText);
                if (!guTest.Equals(Guid.Empty))
                    UserID = guTest;
            }

            parsedNode = node.SelectSingleNode("UserContext");
            if (parsedNode != null)
            {
                // Only zero or above is stored. For example, "-1" leaves UserContext unchanged,
                // and so does the -1 default it would have had.
                int iTest = Convert.ToInt32(parsedNode.InnerText);
                if (iTest >= 0)
                    UserContext = iTest;
            }

            parsedNode = node.SelectSingleNode("AppointmentFrom");
            if (parsedNode != null)
            {
                dtTest = Convert.ToDateTime(parsedNode.InnerText, CultureInfo.InvariantCulture);
                if (dtTest != DateTime.MinValue)
                    AppointmentFrom = dtTest;
            }

            parsedNode = node.SelectSingleNode("AppointmentTo");
            if (parsedNode != null)
            {
                dtTest = Convert.ToDateTime(parsedNode.InnerText, CultureInfo.InvariantCulture);
                if (dtTest != DateTime.MinValue)
                    AppointmentTo = dtTest;
            }

            parsedNode = node.SelectSingleNode("ShippingBranchID");
            // Unlike UserID, a Guid.Empty value is assigned here, which resets the shipping ID to
            // unset.
            if (parsedNode != null)
                ShippingBranchID = new Guid(parsedNode.InnerText);

            parsedNode = node.SelectSingleNode("ShippingZoneID");
            if (parsedNode != null)
                ShippingZoneID = new Guid(parsedNode.InnerText);

            parsedNode = node.SelectSingleNode("QuoteTaskStatus");
            if (parsedNode != null)
                QuoteTaskStatus = (ZALDETIA.CommonLibrary.QuoteTaskStatuses)Convert.ToInt32(parsedNode.InnerText);

            parsedNode = node.SelectSingleNode("QuoteNumber");
            if (parsedNode != null)
                QuoteNumber = parsedNode.InnerText;

            parsedNode = node.SelectSingleNode("TouchTimeComponentID");
            // int.Parse throws on empty or non-numeric text. Inside this method, the touch-time
            // elements are the last ones read.
            if (parsedNode != null)
                TouchTimeComponentID = int.Parse(parsedNode.InnerText);

            parsedNode = node.SelectSingleNode("TouchTimeProblemID");
            if (parsedNode != null)
                TouchTimeProblemID = int.Parse(parsedNode.InnerText);

            parsedNode = node.SelectSingleNode("TouchTimeRateTypeID");
            if (parsedNode != null)
                TouchTimeRateTypeID = int.Parse(parsedNode.InnerText);

            parsedNode = node.SelectSingleNode("TouchTimeServiceID");
            if (parsedNode != null)
                TouchTimeServiceID = int.Parse(parsedNode.InnerText);
        }
        #endregion

        #region WeltaRia.WebCommon.IBinarySerialization
        /// <summary>
        /// Writes the version first and then every field in a fixed order. Each nullable is written
        /// as a bool flag followed by its value only when the flag is true. Strings and the two
        /// shipping Guids are written without a flag. LoadBinarySerialization must read in exactly
        /// this order and use the same plain or optimized call for each field.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // A negative AppointmentType is written as absent, which matches IsEmpty treating -1
            // as unset. On load the property is then left unchanged.
            if (AppointmentType.HasValue && ((int)AppointmentType.Value >= 0))
            {
                writer.Write(true);
                writer.WriteOptimized((int)AppointmentType.Value);
            }
            else
            {
                writer.Write(false);
            }

            writer.Write(ClientIntegration);
            writer.Write(ClientName);

            if (QuoteApptStatus.HasValue)
            {
                writer.Write(true);
                writer.WriteOptimized((int)QuoteApptStatus.Value);
            }
            else
            {
                writer.Write(false);
            }

            if (ShipFrom.HasValue)
            {
                writer.Write(true);
                writer.Write(ShipFrom.Value);
            }
            else
            {
                writer.Write(false);
            }

            if (ShipTo.HasValue)
            {
                writer.Write(true);
                writer.Write(ShipTo.Value);
            }
            else
            {
                writer.Write(false);
            }

            if (UserID.HasValue)
            {
                writer.Write(true);
                writer.WriteOptimized(UserID.Value);
            }
            else
            {
                writer.Write(false);
            }

            if (UserContext.HasValue)
            {
                writer.Write(true);
                // UserContext uses the plain int write here, while the enum fields use
                // WriteOptimized. The loader pairs it with ReadInt32, so the two calls must change
                // together.
                writer.Write(UserContext.Value);
            }
            else
            {
                writer.Write(false);
            }

            if (AppointmentFrom.HasValue)
            {
                writer.Write(true);
                writer.Write(AppointmentFrom.Value);
            }
            else
            {
                writer.Write(false);
            }

            if (AppointmentTo.HasValue)
            {
                writer.Write(true);
                writer.Write(AppointmentTo.Value);
            }
            else
            {
                writer.Write(false);
            }

            // Written on every call with no flag, because these Guids are not nullable.
            writer.WriteOptimized(ShippingBranchID);
            writer.WriteOptimized(ShippingZoneID);

            // Follows the same flag-then-value pattern as the other nullables, in compact form.
            writer.Write(QuoteTaskStatus.HasValue);
            if (QuoteTaskStatus.HasValue)
                writer.WriteOptimized((int)QuoteTaskStatus.Value);

            writer.Write(QuoteNumber);

            // Touch Times
            if (TouchTimeComponentID.HasValue)
            {
                writer.Write(true);
                writer.Write(TouchTimeComponentID.Value);
            }
            else
            {
                writer.Write(false);
            }

            if (TouchTimeProblemID.HasValue)
            {
                writer.Write(true);
                writer.Write(TouchTimeProblemID.Value);
            }
            else
            {
                writer.Write(false);
            }

            if (TouchTimeRateTypeID.HasValue)
            {
                writer.Write(true);
                writer.Write(TouchTimeRateTypeID.Value);
            }
            else
            {
                writer.Write(false);
            }

            if (TouchTimeServiceID.HasValue)
            {
                writer.Write(true);
                writer.Write(TouchTimeServiceID.Value);
            }
            else
            {
                writer.Write(false);
            }

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Rejects a stream whose version differs before reading any field. It then reads fields in
        /// the order GetBinarySerialization wrote them. A false flag leaves the property as it was
        /// rather than clearing it, so reusing an instance keeps old values for absent fields.
        /// </summary>
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new System.Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

            if (reader.ReadBoolean())
                AppointmentType = (ResourceSchedulingClassLibrary.AppointmentType)reader.ReadOptimizedInt32();

            ClientIntegration = reader.ReadString();
            ClientName = reader.ReadString();

            if (reader.ReadBoolean())
                QuoteApptStatus = (QuoteAppointmentStatus)reader.ReadOptimizedInt32();

            if (reader.ReadBoolean())
                ShipFrom = reader.ReadDateTime();

            if (reader.ReadBoolean())
                ShipTo = reader.ReadDateTime();

            if (reader.ReadBoolean())
                UserID = reader.ReadOptimizedGuid();

            if (reader.ReadBoolean())
                UserContext = reader.ReadInt32();

            if (reader.ReadBoolean())
                AppointmentFrom = reader.ReadDateTime();

            if (reader.ReadBoolean())
                AppointmentTo = reader.ReadDateTime();

            ShippingBranchID = reader.ReadOptimizedGuid();
            ShippingZoneID = reader.ReadOptimizedGuid();

            if (reader.ReadBoolean())
                QuoteTaskStatus = (ZALDETIA.CommonLibrary.QuoteTaskStatuses)reader.ReadOptimizedInt32();

            QuoteNumber = reader.ReadString();

            if (reader.ReadBoolean())
                TouchTimeComponentID = reader.ReadInt32();

            if (reader.ReadBoolean())
                TouchTimeProblemID = reader.ReadInt32();

            if (reader.ReadBoolean())
                TouchTimeRateTypeID = reader.ReadInt32();

            if (reader.ReadBoolean())
                TouchTimeServiceID = reader.ReadInt32();

            // When CalledFromParent is true, the reader is left open for the caller that supplied
            // it.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }
}
