/*
 * Holds a user's account, company, contact, markup, licensing and session values, and converts
 * them to and from an XML string. GetSerialization writes a UserData root whose first child is
 * SerializationVersion, followed by one element per field, with numbers and dates formatted in the
 * invariant culture. LoadSerialization parses a string, or takes an already-parsed node, and
 * matches each direct child element of the root by name. Element order matters only for
 * SerializationVersion, which must come before LastUpdate because it decides how the date is
 * parsed. Unknown elements are skipped, and missing elements leave their fields unchanged.
 */
using System;
using System.Xml;
using System.Text;
using System.Globalization;
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
	/// <summary>
	/// Summary description for UserData.
	/// </summary>
	[Serializable]
	public class UserData
	{
		#region Variables

        public string UserName;						// Name of the user
		public string Password;                    // Password
		/// <summary>
		/// Written as Base64 text and only when not null; if the element is absent on load, the
		/// field keeps whatever value it already had.
		/// </summary>
		public byte[] Salt;                        // Salt to use with hashed password
		public byte[] HashedPassword;            // Hashed password
		public string Email;						// Email
		/// <summary>
		/// Serialized inside a CDATA section so embedded markup is kept as is rather than escaped;
		/// content containing "]]&gt;" makes the writer's WriteCData throw ArgumentException.
		/// </summary>
		public string SecurityXML;					// Security stored as XML
		public string QuoteHeaderConfigXML;			// Custom quote header config xml
		/// <summary>
		/// Written with seven fractional-second digits and no time-zone designator, so the reloaded
		/// value keeps sub-second precision but has DateTimeKind.Unspecified.
		/// </summary>
		public DateTime LastUpdate;					// Last update
		public Guid UserID;							// User ID (Primary Key)
		public string SessionID;					// Session ID
		public Guid MachineID;						// ID of the machine
		public Guid GroupID;						// Group ID
		public bool Manufacturer;					// Is this user a manufacturer?
		/// <summary>
		/// The markup floats are written and parsed with the invariant culture, so 12.5 is always
		/// "12.5" and never "12,5", whatever the machine's regional settings are.
		/// </summary>
		public float MinMarkupPct;					// Minimum markup
		public float MaxMarkupPct;					// Maximum markup
		public float MinMarkupAmt;					// Minimum markup
		public float MaxMarkupAmt;					// Maximum markup
        public float TwoStepMarkupAmt;              // Two step markup amount
        public float TwoStepMarkupPct;              // Two step markup percent
		public string CompanyName;					// Company name
		public string CompanyAddress1;				// Company address 1
		public string CompanyAddress2;				// Company address 2
		public string CompanyAddress3;				// Company address 3
		public string CompanyCity;					// Company city
		public string CompanyState;					// Company state
		public string CompanyFax;					// Company fax
		public string CompanyPhone;					// Company phone
		public string CompanyZip;					// Company zip
		public string CompanyEmail;					// Company email
		public string UserFullName;					// User's Full Name
		public string UserFirstName;				// User's first name
		public string UserLastName;					// User's last name
		public string UserAddress1;					// User's Address 1
		public string UserAddress2;					// User's Address 2
		public string UserCity;						// User's city
		public string UserZip;						// User's zip code
		public string UserState;					// User's state
		public string UserFax;						// User's fax
		public string UserPhone;					// User's phone number
		public int MarkupDisplayType;				// Markup display type of user
		/// <summary>
		/// The single SalesRepID element sits directly under the root. The SalesRepIDs list uses
		/// child elements with the same name, and the loader keeps the two apart by nesting level.
		/// </summary>
		public Guid SalesRepID;						// ID of Sales Rep/Outside Rep
		public string	IntegrationID;      // User Integration ID - used when exporting quotes.
		public int UserStatus;               // User Status (not local field: reference only)
		public int WindowStoreDefaultID;     // ID of the default window proprietary store
		public int BusinessSegmentDefaultID;     // ID of the default business segment
		public Guid m_gClientDefaultID;				// Default client id for imports and other needs
		public string m_sContactID;					// The contact ID of the user
		public string m_sContactName;				// The contact name of the user
        public string m_sCustomField1;              // Currently only used by a dealer schedule export
        public string m_sCustomField2;              // Currently only used by a dealer schedule export
        public string m_sCustomField3;              // Currently only used by a dealer schedule export
        public string m_sCustomField4;              // Currently only used by a dealer schedule export
        public string m_sCustomField5;              // Currently only used by a dealer schedule export
        public string Custom6;
        /// <summary>
        /// Serialized as a SalesRepIDs wrapper holding one SalesRepID child per Guid. The wrapper
        /// is omitted when the list is null or empty, so on a fresh object an empty list reloads as
        /// null.
        /// </summary>
        public List<Guid> SalesRepIDs;
        /// <summary>
        /// Serialized as a BrandIDs wrapper with invariant-culture BrandID children; omitted when
        /// null or empty, so an empty list reloads as null on a fresh object.
        /// </summary>
        public List<int> BrandIDs;
        public int DealerAdmin;          //User is part of Dealer Admin group
        public int UserNamePrefix;       //User Type Prefixing 0=No, 1=Prefix Free, 2=Prefix Deluxe.
        /// <summary>
        /// Round-tripped with whole-second precision only: a time of 14:05:09.750 is written as
        /// 14:05:09, and the fraction is lost.
        /// </summary>
        public DateTime PasswordExpirationDate;  //Optionally used when pass compliance is enabled at the client.
        public int RemoteSQLServerID;    //Server Identifier.
        public int UserContext;          //Account type of user. Created by the proxy user (1) or by themselves (2) or by another user(3). default (0) = invalid/error value.
        /// <summary>
        /// LicenseKeys and LicenseValues are written as two separate wrappers, and each is read
        /// back in its own document order; the serialization code does not check that they have the
        /// same count.
        /// </summary>
        public List<string> LicenseKeys;
        public List<string> LicenseValues;
        public bool TwoStep;
        public string CellPhoneNumber;
        public bool ManufacturerRestrictedClients;
        /// <summary>
        /// Written last, as CDATA, but the loader matches it by name, so its position in the output
        /// does not matter.
        /// </summary>
        public string PerformanceProfile;

    #endregion

		#region Serialization

        // Increment this once for each additional backwards compatible change
        // Set this to a negative value to indicate that all further serialization changes are backwards incompatible
        private int _serializationVersion = 1;

        /// <summary>
        /// Serialization name.
        /// NOTE: When changing SerializationName be sure to update
        ///       the tag names used in LoadSerialization and GetSerialization
        /// </summary>
        private const string SerializationName = "UserData";
        
        /// <summary>
		/// Retrieves the XML serialization
		/// </summary>
		/// <returns>Serialized class</returns>
        public string GetSerialization()
        {
            // The writer below sends all of its output into this builder, whose text is returned
            // once the writer is closed.
            StringBuilder serializedXmlStringBuilder = new StringBuilder();
            XmlWriterSettings xmlSettings = new XmlWriterSettings();
            // Omitting the XML declaration lets the result be placed inside a larger document
            // without a second declaration; indentation only adds whitespace, which the loader
            // skips as non-element nodes.
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;

            // Every culture-sensitive value (floats, ints, dates) goes through the invariant
            // culture, so the loader, which uses the same culture, can read output written on a
            // machine with any regional settings.
            IFormatProvider dataFormatter = CultureInfo.InvariantCulture;
            // The using block disposes the writer even if a write throws part way through.
            using (XmlWriter serializedXmlWriter = XmlWriter.Create(serializedXmlStringBuilder, xmlSettings))
            {
                serializedXmlWriter.WriteStartElement(SerializationName);

                // Written first because the loader reads children in document order and needs this
                // value before it reaches LastUpdate. If it is missing or comes later, the loader
                // falls back to the legacy date format.
                serializedXmlWriter.WriteStartElement("SerializationVersion");
                serializedXmlWriter.WriteString(_serializationVersion.ToString());
                serializedXmlWriter.WriteEndElement();

				// WriteString escapes characters such as < and &. A null string produces an empty
				// element, which reloads as an empty string, not null; this holds for every string
				// field written this way.
				serializedXmlWriter.WriteStartElement("UserName");
				serializedXmlWriter.WriteString(UserName);
				serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("Password");
                serializedXmlWriter.WriteString(Password);
                serializedXmlWriter.WriteEndElement();
                // Salt is optional in the output, while the other scalar fields are always
                // written.
                if (Salt != null)
                {
                    serializedXmlWriter.WriteStartElement("Salt");
                    serializedXmlWriter.WriteString(Convert.ToBase64String(Salt));
                    serializedXmlWriter.WriteEndElement();
                }
				serializedXmlWriter.WriteStartElement("Email");
				serializedXmlWriter.WriteString(Email);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("SecurityXML");
				// CDATA keeps the security markup readable in the output. On load, InnerText
				// returns the section's content unchanged. A null value still produces an empty
				// CDATA section.
				serializedXmlWriter.WriteCData(SecurityXML);
				serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("QuoteHeaderConfigXML");
                serializedXmlWriter.WriteCData(QuoteHeaderConfigXML);
                serializedXmlWriter.WriteEndElement();
                // The custom format copies the literal T between the date and the time and uses a
                // 24-hour clock, so 2:05:09.5 PM becomes "T14:05:09.5000000". This is exactly the
                // format the loader expects when a SerializationVersion of zero or more has been
                // read.
                serializedXmlWriter.WriteStartElement("LastUpdate");
                //use invariant format to avoid problems with dates and times
                serializedXmlWriter.WriteString(LastUpdate.ToString("yyyy-MM-ddTHH:mm:ss.fffffff", dataFormatter));
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("UserID");
				serializedXmlWriter.WriteString(UserID.ToString());
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("SessionID");
				serializedXmlWriter.WriteString(SessionID);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("MachineID");
				serializedXmlWriter.WriteString(MachineID.ToString());
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("GroupID");
				serializedXmlWriter.WriteString(GroupID.ToString());
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("Manufacturer");
				// bool.ToString yields "True" or "False", which Boolean.Parse reads back without
				// regard to case.
				serializedXmlWriter.WriteString(Manufacturer.ToString());
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("MinMarkupPct");
				// Float values use the invariant culture here and on load, so the decimal
				// separator is always a period.
				serializedXmlWriter.WriteString(MinMarkupPct.ToString(dataFormatter));
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("MaxMarkupPct");
				serializedXmlWriter.WriteString(MaxMarkupPct.ToString(dataFormatter));
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("MinMarkupAmt");
				serializedXmlWriter.WriteString(MinMarkupAmt.ToString(dataFormatter));
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("MaxMarkupAmt");
				serializedXmlWriter.WriteString(MaxMarkupAmt.ToString(dataFormatter));
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("TwoStepMarkupAmt");
				serializedXmlWriter.WriteString(TwoStepMarkupAmt.ToString(dataFormatter));
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("TwoStepMarkupPct");
				serializedXmlWriter.WriteString(TwoStepMarkupPct.ToString(dataFormatter));
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("CompanyName");
				serializedXmlWriter.WriteString(CompanyName);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("CompanyAddress1");
				serializedXmlWriter.WriteString(CompanyAddress1);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("CompanyAddress2");
				serializedXmlWriter.WriteString(CompanyAddress2);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("CompanyAddress3");
				serializedXmlWriter.WriteString(CompanyAddress3);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("CompanyCity");
				serializedXmlWriter.WriteString(CompanyCity);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("CompanyState");
				serializedXmlWriter.WriteString(CompanyState);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("CompanyFax");
				serializedXmlWriter.WriteString(CompanyFax);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("CompanyPhone");
				serializedXmlWriter.WriteString(CompanyPhone);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("CompanyZip");
				serializedXmlWriter.WriteString(CompanyZip);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("CompanyEmail");
				serializedXmlWriter.WriteString(CompanyEmail);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("UserFullName");
				serializedXmlWriter.WriteString(UserFullName);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("UserFirstName");
				serializedXmlWriter.WriteString(UserFirstName);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("UserLastName");
				serializedXmlWriter.WriteString(UserLastName);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("UserAddress1");
				serializedXmlWriter.WriteString(UserAddress1);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("UserAddress2");
				serializedXmlWriter.WriteString(UserAddress2);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("UserCity");
				serializedXmlWriter.WriteString(UserCity);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("UserZip");
				serializedXmlWriter.WriteString(UserZip);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("UserState");
				serializedXmlWriter.WriteString(UserState);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("UserFax");
				serializedXmlWriter.WriteString(UserFax);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("UserPhone");
				serializedXmlWriter.WriteString(UserPhone);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("MarkupDisplayType");
				// Integer fields also use the invariant culture here and on load, with
				// Int32.Parse.
				serializedXmlWriter.WriteString(MarkupDisplayType.ToString(dataFormatter));
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("SalesRepID");
				// Guid.ToString() gives the hyphenated 32-hex-digit form, which the Guid(string)
				// constructor used by the loader accepts. Guid.Empty is written as all zeros and
				// reloads as Guid.Empty.
				serializedXmlWriter.WriteString(SalesRepID.ToString());
				serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("IntegrationID");
                serializedXmlWriter.WriteString(IntegrationID);
                serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("UserStatus");
                serializedXmlWriter.WriteString(UserStatus.ToString(dataFormatter));
                serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("WindowStoreDefaultID");
                serializedXmlWriter.WriteString(WindowStoreDefaultID.ToString(dataFormatter));
                serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("BusinessSegmentDefaultID");
                serializedXmlWriter.WriteString(BusinessSegmentDefaultID.ToString(dataFormatter));
                serializedXmlWriter.WriteEndElement();
				// Element names for the m_-prefixed fields repeat the field names exactly, and the
				// loader's switch cases use these same names, so renaming one side breaks the
				// round trip.
				serializedXmlWriter.WriteStartElement("m_gClientDefaultID");
				serializedXmlWriter.WriteString(m_gClientDefaultID.ToString());
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("m_sContactID");
				serializedXmlWriter.WriteString(m_sContactID);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("m_sContactName");
				serializedXmlWriter.WriteString(m_sContactName);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("m_sCustomField1");
				serializedXmlWriter.WriteString(m_sCustomField1);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("m_sCustomField2");
				serializedXmlWriter.WriteString(m_sCustomField2);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("m_sCustomField3");
				serializedXmlWriter.WriteString(m_sCustomField3);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("m_sCustomField4");
				serializedXmlWriter.WriteString(m_sCustomField4);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("m_sCustomField5");
				serializedXmlWriter.WriteString(m_sCustomField5);
				serializedXmlWriter.WriteEndElement();
				serializedXmlWriter.WriteStartElement("Custom6");
				serializedXmlWriter.WriteString(Custom6);
				serializedXmlWriter.WriteEndElement();
                // The whole SalesRepIDs block is left out when the list is null or empty, so the
                // loader never sees an empty wrapper from this writer.
                if (SalesRepIDs != null && SalesRepIDs.Count > 0)
                {
                    serializedXmlWriter.WriteStartElement("SalesRepIDs");
                    foreach (Guid guid in SalesRepIDs)
                    {
                        // Each entry reuses the SalesRepID element name, but only inside the
                        // wrapper. The loader reads these in its SalesRepIDs case and not in the
                        // top-level SalesRepID case.
                        serializedXmlWriter.WriteStartElement("SalesRepID");
                        serializedXmlWriter.WriteString(guid.ToString());
                        serializedXmlWriter.WriteEndElement();
                    }
                    serializedXmlWriter.WriteEndElement();
                }
                if (BrandIDs != null && BrandIDs.Count > 0)
                {
                    serializedXmlWriter.WriteStartElement("BrandIDs");
                    foreach (int brandID in BrandIDs)
                    {
                        serializedXmlWriter.WriteStartElement("BrandID");
                        serializedXmlWriter.WriteString(brandID.ToString(dataFormatter));
                        serializedXmlWriter.WriteEndElement();
                    }
                    serializedXmlWriter.WriteEndElement();
                }
                serializedXmlWriter.WriteStartElement("DealerAdmin");
                serializedXmlWriter.WriteString(DealerAdmin.ToString(dataFormatter));
                serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("UserNamePrefix");
                serializedXmlWriter.WriteString(UserNamePrefix.ToString(dataFormatter));
                serializedXmlWriter.WriteEndElement();
                // Uses a format with whole seconds only. The loader parses PasswordExpirationDate
                // with this exact format, so the two strings must stay identical.
                serializedXmlWriter.WriteStartElement("PasswordExpirationDate");
                //use invariant format to avoid problems with dates and times
                serializedXmlWriter.WriteString(PasswordExpirationDate.ToString("yyyy-MM-dd HH:mm:ss", dataFormatter));
                serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("RemoteSQLServerID");
                serializedXmlWriter.WriteString(RemoteSQLServerID.ToString(dataFormatter));
                serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("UserContext");
                serializedXmlWriter.WriteString(UserContext.ToString(dataFormatter));
                serializedXmlWriter.WriteEndElement();
                // LicenseKeys are written only when the list is non-empty, each key as plain
                // escaped text.
                if (LicenseKeys != null && LicenseKeys.Count > 0)
                {
                    serializedXmlWriter.WriteStartElement("LicenseKeys");
                    foreach (string key in LicenseKeys)
                    {
                        serializedXmlWriter.WriteStartElement("LicenseKey");
                        serializedXmlWriter.WriteString(key);
                        serializedXmlWriter.WriteEndElement();
                    }
                    serializedXmlWriter.WriteEndElement();
                }
                // LicenseValues are written only when the list is non-empty, each value under its
                // own LicenseValue element.
                if (LicenseValues != null && LicenseValues.Count > 0)
                {
                    serializedXmlWriter.WriteStartElement("LicenseValues");
                    foreach (string value in LicenseValues)
                    {
                        serializedXmlWriter.WriteStartElement("LicenseValue");
                        // Calling ToString(IFormatProvider) on a string returns that same string,
                        // so the formatter has no effect here.
                        serializedXmlWriter.WriteString(value.ToString(dataFormatter));
                        serializedXmlWriter.WriteEndElement();
                    }
                    serializedXmlWriter.WriteEndElement();
                }
                serializedXmlWriter.WriteStartElement("TwoStep");
                serializedXmlWriter.WriteString(TwoStep.ToString());
                serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("CellPhoneNumber");
                serializedXmlWriter.WriteString(CellPhoneNumber);
                serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("ManufacturerRestrictedClients");
                serializedXmlWriter.WriteString(ManufacturerRestrictedClients.ToString());
                serializedXmlWriter.WriteEndElement();
                serializedXmlWriter.WriteStartElement("PerformanceProfile");
                // PerformanceProfile goes out as CDATA like SecurityXML, and the same "]]>" limit
                // applies.
                serializedXmlWriter.WriteCData(PerformanceProfile);
                serializedXmlWriter.WriteEndElement();
                // This closes the UserData root element. Everything written after
                // SerializationVersion is one of its children.
                serializedXmlWriter.WriteEndElement(); // root

				// Flush and Close push any buffered output into the builder before it is read.
				// Without them the returned string could be cut short, because the using block
				// would dispose the writer only after the return expression had run.
				serializedXmlWriter.Flush();
				serializedXmlWriter.Close();
			}
            // The result is an indented UserData fragment with no XML declaration, ready for
            // either LoadSerialization overload.
            return serializedXmlStringBuilder.ToString();
		}

		/// <summary>
		/// Deserializes the class
		/// </summary>
		/// <param name="inputXML">Serialized class</param>
		public void LoadSerialization( string inputXML )
		{
			// LoadXml throws XmlException on malformed or empty input. The root element's name is
			// not checked, so any root with the expected children loads.
			XmlDocument inputXmlDocument = new XmlDocument();
			inputXmlDocument.LoadXml( inputXML );

            // Hands the parsed root to the node-based overload, so string input and embedded-node
            // input go through the same field mapping.
            LoadSerialization(inputXmlDocument.DocumentElement);
		}

        /// <summary>
        /// Load parts of serialization from the XML nodes.  Used when it isn't a top-level class serialization.
        /// </summary>
        /// <param name="rootNode"></param>
		public void LoadSerialization(XmlNode rootNode)
		{
            // Uses the same invariant culture as GetSerialization, so numbers and dates written on
            // any machine parse the same way here.
            IFormatProvider dataFormatter = CultureInfo.InvariantCulture;
            // The value -1 means no SerializationVersion element has been read yet. It stays -1
            // for legacy XML that lacks the element, and that selects the legacy LastUpdate
            // format.
            int serializationVersion = -1;

            // Only direct children of the root are visited, in document order. Fields whose
            // elements are absent keep their current values, so loading into an object that is
            // reused mixes the old data with the new.
            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                // Skips comments, text and processing instructions at the root level, so only real
                // elements reach the name switch.
                if (childNode.NodeType != XmlNodeType.Element)
                    continue;

                string nodeName = childNode.Name;
                // Matching is exact and case-sensitive: an element named "username" would fall
                // through to the default case and be ignored.
                switch (nodeName)
                {
                    case "UserName":
                        UserName = childNode.InnerText;
					    break;

                    case "SerializationVersion":
                        // Convert.ToInt32 throws FormatException for non-numeric text. Writers
                        // emit 1, and any value of zero or more selects the seven-digit LastUpdate
                        // format.
                        serializationVersion = Convert.ToInt32(childNode.InnerText);
                        break;

                    case "Password":
                        Password = childNode.InnerText;
                        break;

                    case "Salt":
                        // Convert.FromBase64String throws FormatException if the text is not valid
                        // Base64. This replaces the whole array rather than merging into it.
                        Salt = Convert.FromBase64String(childNode.InnerText);
                        break;

                    case "Email":
                        Email = childNode.InnerText;
					    break;

                    case "SecurityXML":
                        // When the element holds a CDATA section, InnerText returns its raw
                        // content, so markup written by GetSerialization comes back unchanged.
                        SecurityXML = childNode.InnerText;
					    break;

                    case "QuoteHeaderConfigXML":
                        QuoteHeaderConfigXML = childNode.InnerText;
                        break;

                    // The version check uses whatever has been read before this element, so
                    // SerializationVersion must precede LastUpdate in the XML. With a version of 1
                    // the text "…T14:05:09.5000000" parses, while the legacy branch expects "…
                    // 14:05:09". ParseExact throws FormatException when the text does not match
                    // the format chosen.
                    case "LastUpdate":
                        //well, this is to mitigate a bug introduced in 4.0; the LastUpdate date was being written out in the default set of cultural settings;
                        //this meant that if you changed the cultural settings of the windows user the UserData would not load.
                        //this also changed the way this date is being stored into a version serialized object to avoid problems in the future.
                        if (serializationVersion >= 0)
                        {
                            //we will assume this changed the way it serialized.
                            LastUpdate = DateTime.ParseExact(childNode.InnerText, "yyyy-MM-ddTHH:mm:ss.fffffff", dataFormatter);
                        }
                        else
                        {
                            //we need to fall back to legacy parsing.
                            LastUpdate = DateTime.ParseExact(childNode.InnerText, "yyyy-MM-dd HH:mm:ss", dataFormatter);
                        }

                        break;
                    // Handled by name, so its position as the last element in the output makes no
                    // difference here.
                    case "PerformanceProfile":
                        PerformanceProfile = childNode.InnerText;
                        break;

                    case "UserID":
                        // The Guid(string) constructor throws FormatException on malformed text.
                        // UserID, MachineID, GroupID and the other Guid fields follow this same
                        // rule.
                        UserID = new Guid(childNode.InnerText);
					    break;

                    case "SessionID":
                        SessionID = childNode.InnerText;
					    break;

                    case "MachineID":
                        MachineID = new Guid(childNode.InnerText);
					    break;

                    case "GroupID":
                        GroupID = new Guid(childNode.InnerText);
					    break;

                    case "Manufacturer":
                        // Boolean.Parse accepts "True" or "False" in any case and throws
                        // FormatException on anything else, including an empty element.
                        Manufacturer = Boolean.Parse(childNode.InnerText);
					    break;

                    case "MinMarkupPct":
                        // float.Parse with the invariant culture reads the period-separated text
                        // written by GetSerialization. A comma-decimal string from an older
                        // culture-dependent writer would not parse as intended.
                        MinMarkupPct = float.Parse(childNode.InnerText, dataFormatter);
					    break;

                    case "MaxMarkupPct":
                        MaxMarkupPct = float.Parse(childNode.InnerText, dataFormatter);
					    break;

                    case "MinMarkupAmt":
                        MinMarkupAmt = float.Parse(childNode.InnerText, dataFormatter);
					    break;

                    case "MaxMarkupAmt":
                        MaxMarkupAmt = float.Parse(childNode.InnerText, dataFormatter);
					    break;

                    case "TwoStepMarkupAmt":
                        TwoStepMarkupAmt = float.Parse(childNode.InnerText, dataFormatter);
                        break;

                    case "TwoStepMarkupPct":
                        TwoStepMarkupPct = float.Parse(childNode.InnerText, dataFormatter);
                        break;

                    case "CompanyName":
                        CompanyName = childNode.InnerText;
					    break;

                    case "CompanyAddress1":
                        CompanyAddress1 = childNode.InnerText;
					    break;

                    case "CompanyAddress2":
                        CompanyAddress2 = childNode.InnerText;
					    break;

                    case "CompanyAddress3":
                        CompanyAddress3 = childNode.InnerText;
                        break;

                    case "CompanyCity":
                        CompanyCity = childNode.InnerText;
					    break;

                    case "CompanyState":
                        CompanyState = childNode.InnerText;
					    break;

                    case "CompanyFax":
                        CompanyFax = childNode.InnerText;
					    break;

                    case "CompanyPhone":
                        CompanyPhone = childNode.InnerText;
					    break;

                    case "CompanyZip":
                        CompanyZip = childNode.InnerText;
					    break;

                    case "CompanyEmail":
                        CompanyEmail = childNode.InnerText;
					    break;

                    case "UserFullName":
                        UserFullName = childNode.InnerText;
					    break;

                    case "UserFirstName":
                        UserFirstName = childNode.InnerText;
					    break;

                    case "UserLastName":
                        UserLastName = childNode.InnerText;
					    break;

                    case "UserAddress1":
                        UserAddress1 = childNode.InnerText;
					    break;

                    case "UserAddress2":
                        UserAddress2 = childNode.InnerText;
					    break;

                    case "UserCity":
                        UserCity = childNode.InnerText;
            			break;

                    case "UserZip":
                        UserZip = childNode.InnerText;
                        break;

                    case "UserState":
                        UserState = childNode.InnerText;
                        break;

                    case "UserFax":
                        UserFax = childNode.InnerText;
                        break;

                    case "UserPhone":
                        UserPhone = childNode.InnerText;
                        break;

                    case "MarkupDisplayType":
                        // Int32.Parse throws FormatException for non-numeric text and
                        // OverflowException for values outside the int range. This applies to
                        // every integer field below.
                        MarkupDisplayType = Int32.Parse(childNode.InnerText, dataFormatter);
                        break;

                    // This is the single top-level SalesRepID. Children of the SalesRepIDs wrapper
                    // never reach this case, because the outer loop only visits direct children of
                    // the root.
                    case "SalesRepID":
                        SalesRepID = new Guid(childNode.InnerText);
                        break;

                    case "IntegrationID":
                        IntegrationID = childNode.InnerText;
                        break;

                    case "UserStatus":
                        UserStatus = Int32.Parse(childNode.InnerText, dataFormatter);
                        break;

                    case "WindowStoreDefaultID":
                        WindowStoreDefaultID = Int32.Parse(childNode.InnerText, dataFormatter);
                        break;

                    case "BusinessSegmentDefaultID":
                        BusinessSegmentDefaultID = Int32.Parse(childNode.InnerText, dataFormatter);
                        break;

                    // These case labels must match the m_-prefixed element names that
                    // GetSerialization writes.
                    case "m_gClientDefaultID":
                        m_gClientDefaultID = new Guid(childNode.InnerText);
					    break;

                    case "m_sContactID":
                        m_sContactID = childNode.InnerText;
					    break;

                    case "m_sContactName":
                        m_sContactName = childNode.InnerText;
					    break;

                    case "m_sCustomField1":
                        m_sCustomField1 = childNode.InnerText;
					    break;

                    case "m_sCustomField2":
                        m_sCustomField2 = childNode.InnerText;
					    break;

                    case "m_sCustomField3":
                        m_sCustomField3 = childNode.InnerText;
					    break;

                    case "m_sCustomField4":
                        m_sCustomField4 = childNode.InnerText;
					    break;

                    case "m_sCustomField5":
                        m_sCustomField5 = childNode.InnerText;
					    break;

                    case "Custom6":
                        Custom6 = childNode.InnerText;
					    break;

                    case "SalesRepIDs":
                        // The list is created only when the first SalesRepID child is found, and
                        // entries are appended. A wrapper with no matching children leaves the
                        // field null or unchanged, and loading the same XML twice into one object
                        // duplicates every entry.
                        foreach (XmlNode subNode in childNode.ChildNodes)
                        {
                            if (subNode.NodeType == XmlNodeType.Element && subNode.Name == "SalesRepID")
                            {
                                if (SalesRepIDs == null)
                                    SalesRepIDs = new List<Guid>();
                                SalesRepIDs.Add(new Guid(subNode.InnerText));
                            }
                        }
					    break;

                    case "BrandIDs":
                        // BrandIDs follows the same lazy-create-and-append rule, parsing each
                        // BrandID with the invariant culture; one non-numeric entry throws and
                        // stops the whole load.
                        foreach (XmlNode subNode in childNode.ChildNodes)
                        {
                            if (subNode.NodeType == XmlNodeType.Element && subNode.Name == "BrandID")
                            {
                                if (BrandIDs == null)
                                    BrandIDs = new List<int>();
                                BrandIDs.Add(Int32.Parse(subNode.InnerText, dataFormatter));
                            }
                        }
					    break;

                    case "DealerAdmin":
                        DealerAdmin = Int32.Parse(childNode.InnerText, dataFormatter);
					    break;

                    case "UserNamePrefix":
                        UserNamePrefix = Int32.Parse(childNode.InnerText, dataFormatter);
					    break;

                    // Only the whole-second format is accepted here. Text with fractional seconds
                    // or a T separator throws FormatException.
                    case "PasswordExpirationDate":
                        //use invariant format to avoid problems with dates and times
                        PasswordExpirationDate = DateTime.ParseExact(childNode.InnerText, "yyyy-MM-dd HH:mm:ss", dataFormatter);
                        break;

                    case "RemoteSQLServerID":
                        RemoteSQLServerID = Int32.Parse(childNode.InnerText, dataFormatter);
                        break;

                    case "UserContext":
                        UserContext = Int32.Parse(childNode.InnerText, dataFormatter);
                        break;

                    case "LicenseKeys":
                        // LicenseKeys are appended in document order to any existing list.
                        // Children with other names inside the wrapper are ignored.
                        foreach (XmlNode subNode in childNode.ChildNodes)
                        {
                            if (subNode.NodeType == XmlNodeType.Element && subNode.Name == "LicenseKey")
                            {
                                if (LicenseKeys == null)
                                    LicenseKeys = new List<string>();
                                LicenseKeys.Add(subNode.InnerText);
                            }
                        }
                        break;

                    case "LicenseValues":
                        // LicenseValues are read independently of LicenseKeys, so their order and
                        // count come only from their own wrapper.
                        foreach (XmlNode subNode in childNode.ChildNodes)
                        {
                            if (subNode.NodeType == XmlNodeType.Element && subNode.Name == "LicenseValue")
                            {
                                if (LicenseValues == null)
                                    LicenseValues = new List<string>();
                                LicenseValues.Add(subNode.InnerText);
                            }
                        }
                        break;

                    case "TwoStep":
                        // The same Boolean.Parse rules as Manufacturer apply: the match ignores
                        // case, and empty or other text throws.
                        TwoStep = bool.Parse(childNode.InnerText);
                        break;

                    case "CellPhoneNumber":
                        CellPhoneNumber = childNode.InnerText;
                        break;

                    case "ManufacturerRestrictedClients":
                        ManufacturerRestrictedClients = bool.Parse(childNode.InnerText);
                        break;
                    // Ignoring unrecognised elements lets XML that carries extra elements still
                    // load, with only the known fields filled.
                    default:
                        // unknown element -- ignore
                        break;
				}
			}
		}
		#endregion
    }
}
