/*
 * Carries the result of authenticating a user (return code, identity, session, password expiry,
 * markup values, status and optional salt and hashed password) and converts it to and from a small
 * XML document. GetSerialization writes one child element per property under a root named by
 * SerializationName. Dates use a fixed invariant pattern and byte arrays are written as Base64,
 * while the Session element wraps the SessionCookie's own serialization in CDATA. The string
 * overload of LoadSerialization parses the XML and passes its root element to the node overload.
 * That overload matches children by element name, so their order does not matter.
 */
using System;
using System.Text;
using System.Xml;
using System.Globalization;

namespace WeltaRia.WebCommon
{
    public class AuthenticateUserAppOutputParams
    {
        #region class variables

        /// <summary>
        /// Root element name written by GetSerialization; the loader never checks the root name and
        /// only walks the root's children.
        /// </summary>
        public const string SerializationName = "AuthenticateUserAppOutputParams";
        #endregion class variables

        #region constructor
        public AuthenticateUserAppOutputParams()
        {
            // Starting with an empty SessionCookie lets GetSerialization call
            // Session.GetSerialization before anything has been loaded or assigned.
            Session = new SessionCookie();
        }
        #endregion constructor

        #region properties

        public ReturnCodes ReturnCode { get; set; }
        public DateTime LastUpdate { get; set; }
        public Guid UserID { get; set; }
        public SessionCookie Session { get; set; }
        public bool Manufacturer { get; set; }
        public DateTime PasswordExpirationDate { get; set; }
        public float TwoStepMarkupAmt { get; set; }
        public float TwoStepMarkupPct { get; set; }
        public string Custom6 { get; set; }
        /// <summary>
        /// Python code impact - Anyone who calls the AuthenticateUserAppOutputParams  should be aware of the new UserStatus value.
        /// The difference. The way we authenticate a user has changed slightly.  
        /// We've created a numbering convention based on the R32HF2 paswsword rework.  
        /// <para>Use: this is set during Authentication, it represents what state the user account is in as far as Paradigm is concerned.  </para>
        /// Affected areas/code: Only authen process is impacted as of this time - no other system code uses these directly yet.
        /// Future expansion: is likely as more features are made based on status like account locked, failed login count etc
        /// </summary>
        public int UserStatus { get; set; }
        public byte[] Salt { get; set; }
        public byte[] HashedPassword { get; set; }

        #endregion properties

        #region other methods
        /// <summary>
        /// Returns an indented XML fragment with no declaration. Every property except Salt and
        /// HashedPassword always gets an element, even when it holds a default value. Those two are
        /// omitted when null, so a later load leaves the reader's existing arrays untouched.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder strXmlPreDocument = new StringBuilder();

            XmlWriterSettings oXmlWriterSettings = new XmlWriterSettings();
            oXmlWriterSettings.OmitXmlDeclaration = true;
            oXmlWriterSettings.Indent = true;

            using (XmlWriter oWriter = XmlWriter.Create(strXmlPreDocument, oXmlWriterSettings))
            {
                // Invariant culture keeps the text independent of the server's locale (1.5 is
                // written as "1.5", never "1,5"), so LoadSerialization can parse it back with the
                // same culture.
                var ciEnglish = CultureInfo.InvariantCulture;

                oWriter.WriteStartElement(SerializationName);

                oWriter.WriteStartElement("ReturnCode");
                // The enum is written as its underlying integer, which LoadSerialization casts
                // back; on read any integer is accepted, whether or not it names a defined
                // ReturnCodes member.
                oWriter.WriteString(Convert.ToInt32(ReturnCode).ToString(ciEnglish));
                oWriter.WriteEndElement();

                oWriter.WriteStartElement("LastUpdate");
                // This pattern keeps whole seconds and no time-zone marker, so a value with
                // milliseconds comes back truncated and with an unspecified DateTimeKind.
                // LoadSerialization's ParseExact calls must use the identical pattern.
                oWriter.WriteString(LastUpdate.ToString("yyyy-MM-dd HH:mm:ss", ciEnglish));
                oWriter.WriteEndElement();

                oWriter.WriteStartElement("UserID");
                oWriter.WriteString(UserID.ToString());
                oWriter.WriteEndElement();

                oWriter.WriteStartElement("Session");
                // CDATA stops the nested serialization, which may itself contain markup, from
                // being escaped; on load, this element's InnerText returns that content unchanged
                // for SessionCookie.LoadSerialization.
                oWriter.WriteCData(Session.GetSerialization());
                oWriter.WriteEndElement();

                oWriter.WriteStartElement("Manufacturer");
                // bool.ToString yields "True" or "False", which bool.TryParse accepts on load.
                oWriter.WriteString(Manufacturer.ToString());
                oWriter.WriteEndElement();

                oWriter.WriteStartElement("PasswordExpirationDate");
                oWriter.WriteString(PasswordExpirationDate.ToString("yyyy-MM-dd HH:mm:ss", ciEnglish));
                oWriter.WriteEndElement();

                oWriter.WriteStartElement("TwoStepMarkupAmt");
                oWriter.WriteString(TwoStepMarkupAmt.ToString(ciEnglish));
                oWriter.WriteEndElement();

                oWriter.WriteStartElement("TwoStepMarkupPct");
                oWriter.WriteString(TwoStepMarkupPct.ToString(ciEnglish));
                oWriter.WriteEndElement();

                oWriter.WriteStartElement("Custom6");
                oWriter.WriteString(Custom6);
                oWriter.WriteEndElement();

                oWriter.WriteStartElement("UserStatus");
                oWriter.WriteString(UserStatus.ToString(ciEnglish));
                oWriter.WriteEndElement();

                if (Salt != null)
                {
                    oWriter.WriteStartElement("Salt");
                    // Base64 keeps arbitrary bytes valid as XML text; Convert.FromBase64String
                    // reverses it on load.
                    oWriter.WriteString(Convert.ToBase64String(Salt));
                    oWriter.WriteEndElement();
                }

                if (HashedPassword != null)
                {
                    oWriter.WriteStartElement("HashedPassword");
                    oWriter.WriteString(Convert.ToBase64String(HashedPassword));
                    oWriter.WriteEndElement();
                }

                oWriter.WriteEndElement();
                // Flushing before the using block ends makes sure the StringBuilder holds the
                // complete document when ToString is called below.
                oWriter.Flush();
                oWriter.Close();
            }

            return strXmlPreDocument.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Null or empty input is ignored and leaves every property as it was; malformed
            // non-empty XML makes LoadXml throw.
            if (string.IsNullOrEmpty(xml))
                return;

            XmlDocument preDoc = new XmlDocument();
            preDoc.LoadXml(xml);

            LoadSerialization(preDoc.DocumentElement);
        }

        /// <summary>
        /// Updates only the properties whose elements are present, so missing or unrecognised
        /// elements leave current values in place. Whitespace, comments and other non-element
        /// children at this level are skipped by the node-type check.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            var ciEnglish = CultureInfo.InvariantCulture;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element)
                    continue;
                switch (node.Name)
                {
                    case "UserID":
                        // Guid text is parsed strictly: unlike ReturnCode, Manufacturer or
                        // UserStatus, a malformed value throws instead of being skipped.
                        UserID = new Guid(node.InnerText);
                        break;

                    case "ReturnCode":
                        int iConvertedVal;
                        bool parseResult;
                        // A non-numeric value is skipped rather than thrown, keeping the previous
                        // ReturnCode.
                        parseResult = Int32.TryParse(node.InnerText, out iConvertedVal);
                        if (!parseResult)
                            break;
                        ReturnCode = (ReturnCodes)iConvertedVal;
                        break;

                    case "LastUpdate":
                        // ParseExact throws when the text does not match the write pattern
                        // exactly, including when the element is empty.
                        LastUpdate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", ciEnglish);
                        break;

                    case "Session":
                        // A fresh SessionCookie is created for each Session element, so no earlier
                        // session object is reused.
                        Session = new SessionCookie();
                        Session.LoadSerialization(node.InnerText);
                        break;

                    case "Manufacturer":
                        bool bTest;
                        parseResult = bool.TryParse(node.InnerText, out bTest);
                        if (!parseResult)
                            break;
                        Manufacturer = bTest;
                        break;

                    case "PasswordExpirationDate":
                        PasswordExpirationDate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", ciEnglish);
                        break;

                    case "TwoStepMarkupAmt":
                        // float.Parse throws on empty or malformed text, unlike the TryParse
                        // cases.
                        TwoStepMarkupAmt = float.Parse(node.InnerText, ciEnglish);
                        break;

                    case "TwoStepMarkupPct":
                        TwoStepMarkupPct = float.Parse(node.InnerText, ciEnglish);
                        break;

                    case "Custom6":
                        Custom6 = node.InnerText;
                        break;

                    case "UserStatus":
                        int iOut;
                        parseResult = int.TryParse(node.InnerText, out iOut);
                        if (!parseResult)
                            break;
                        UserStatus = iOut;
                        break;

                    case "Salt":
                        // Convert.FromBase64String throws FormatException on text that is not
                        // valid Base64.
                        var otherbyteout = Convert.FromBase64String(node.InnerText);
                        if (otherbyteout == null)
                            break;
                        Salt = otherbyteout;
                        break;

                    case "HashedPassword":
                        var byteout = Convert.FromBase64String(node.InnerText);
                        if (byteout == null)
                            break;
                        HashedPassword = byteout;
                        break;
                }
            }
        }
        #endregion other methods
    }
}
