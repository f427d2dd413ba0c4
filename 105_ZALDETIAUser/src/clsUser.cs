using System;
using System.Text;
using System.Data;
using System.IO;
using System.Collections.Generic;
using System.Xml;
using ZALDETIA.ApplicationPrefs;
using clsProxySettings = ZALDETIA.AutoloaderLib.clsProxySettings;
using NameValue = ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using System.Globalization;

namespace ZALDETIA.User
{
	/// <summary>
	/// Contains all of the information required for a user.
	/// </summary>
	public class clsUser: WELLERIABinarySerialization
    {
        public class clsUserPropertiesForSync
        {
            public string HashedUserName { get; set; }
            public byte[] Salt { get; set; }
        }
		#region Class Data Members

        /// <summary>
        /// Version marker written ahead of the binary payload; LoadBinarySerialization compares it
        /// before reading anything else.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

		private Guid gUserID = new Guid();
		private bool fLocalMode;
		private string sUserName;
		private string sPassword;
        private byte[] btSalt; // OWASP Password Storage, NIST 800-63B 5.1.1.2 
        private byte[] btHashedPassword; // OWASP Password Storage, NIST 800-63B 5.1.1.2
        private string sEmail;
		private string securityXML; // Main Master Security
		/// <summary>
		/// Keyed by vendor ID. Key 0 holds the master security document that the SecurityXML setter
		/// builds; other keys come from SetUserSecurity.
		/// </summary>
		private Dictionary<int, XmlDocument> m_alSecurityXML; // Security by Manufacturer
		private string quoteheaderconfigxml; //ZALDETIA is now controlling the cmsgrid's with this tag
		private string sProjectsXML;
		private string m_sConfiguratorSecurityXML;
        private Guid oMachineID;
		private DateTime lastupdate;
		private DateTime dtLastMsgOfTheDayUpdated;
		private MarkupDisplayTypes eMarkupDisplayType;
		private object oAuth;
		private clsProxySettings oProxy;
        private ApplicationPrefs.ApplicationPrefs oPrefs;
        private bool bManufacturer;
		private Guid gGroupID;
		private Guid m_gSalesRepID;
		private float m_fMinMarkupPct;
		private float m_fMaxMarkupPct;
		private float m_fMinMarkupAmt;
		private float m_fMaxMarkupAmt;
		private float m_fTwoStepMarkupAmt;
		private float m_fTwoStepMarkupPct;
		private string m_sCompanyName;
		private string m_sCompanyAddress1;
		private string m_sCompanyAddress2;
		private string m_sCompanyAddress3;
		private string m_sCompanyCity;
		private string m_sCompanyState;
		private string m_sCompanyFax;
		private string m_sCompanyPhone;
		private string m_sCompanyZip;
		private string m_sCompanyEmail;
		private string m_sUserFullName;
		private string m_sUserFirstName;
		private string m_sUserLastName;
		private string m_sUserAddress1;
		private string m_sUserAddress2;
		private string m_sUserCity;
		private string m_sUserState;
		private string m_sUserZip;
		private string m_sUserFax;
		private string m_sUserPhone;
		private int m_iStatus;
		private int m_iWindowStoreDefaultID;
		private int m_iBusinessSegmentDefaultID;
        private int m_iRemoteSQLServerID;
		private Guid m_gTwoStepCompanyID;
		private Guid m_gClientDefaultID;
		private List<Guid> m_alSalesRepIDs;
		private DateTime m_dtPasswordExpirationDate;
		private List<int> m_lBrandIDs;
		private bool m_bEngineer;
		private string m_sCustom6;
		private DataCacheOptions m_oDataCachOptions;
		private int m_iParentBranchDefaultID;
		private List<int> m_sParentBranchIDList;
		private UserContexts m_eUserContext;
        private NameValue.clsNameValueList m_alLicenseIDs;

        private QuoteTabs m_eDefaultStartTab;
        private bool m_bAlwaysUseConfigDefaultTab;
        private LineItemControlViews m_eDefaultLineView;
        private bool m_bShowChildLines;
        private int m_iLineItemControlToolTipSize;

        #endregion
        #region Constructors

        /// <summary>
        /// Constructor for clsUser class
        /// </summary>
        public clsUser()
            : this(
            QuoteTabs.Quote,
            false,
            LineItemControlViews.MultiLine,
            true,
            300)
        { }

        /// <summary>
        /// The view defaults are stored in fields before InitializeVariables runs, so that Reset
        /// can rebuild the application preferences with the same values later.
        /// </summary>
        public clsUser(
            QuoteTabs eDefaultStartTab,
            bool bAlwaysUseConfigDefaultTab,
            LineItemControlViews defaultLineView,
            bool showChildLines,
            int LineItemControlToolTipSize)
        {
            m_bAlwaysUseConfigDefaultTab = bAlwaysUseConfigDefaultTab;
            m_eDefaultLineView = defaultLineView;
            m_bShowChildLines = showChildLines;
            m_iLineItemControlToolTipSize = LineItemControlToolTipSize;
            m_eDefaultStartTab = eDefaultStartTab;
            // InitAppPrefs is true here, so a new user always starts with a fresh ApplicationPrefs
            // built from these defaults.
            InitializeVariables(true,
                eDefaultStartTab,
                bAlwaysUseConfigDefaultTab,
                defaultLineView,
                showChildLines,
                LineItemControlToolTipSize);
            // Support impersonation starts switched off. SupportUserName starts as an empty
            // string, not null.
            ImpersonatedSession = false;
            SupportUserID = Guid.Empty;
            SupportUserName = string.Empty;
            SupportUserPassword = string.Empty;
            SupportUserSalt = null;
            SupportUserHashedPassword = null;
            // SyncProperties is never null after construction. LoadSerialization and Clone do not
            // replace it.
            SyncProperties = new clsUserPropertiesForSync();
        }
		#endregion
		/// <summary>
		/// checks whether a user has permission to access or if they are associated with certain functionality in Paradigm+. 
		/// If the user has a permission value of 1 or 3, the method returns a value of true. If a value doesn't exist, 0 or 2
		///  then the method returns a value of false.
		/// </summary>
		/// <param name="sAction">This is a string that is pulled from an xml configuration file that should have a unique action throughout Paradigm. This
		/// action is used to validate security for a user.</param>
		/// <returns>Boolean value</returns>
		public bool ValidateSecurity(string sAction)
		{
            // Vendor 0 is the master security document, and a missing entry counts as denied.
            return (ValidateSecurity(sAction, 0));
		}
        public bool ValidateSecurity(string sAction, bool defaultValue)
        {
            return (ValidateSecurity(sAction, 0, defaultValue));
        }
		/// <summary>
		/// Same as method ValidateSecurity(string sAction) except that
		/// it also accepts a VendorID and changes the returning boolean jif 
		/// the show inactive vendors has been set to true 
		/// </summary>
		/// <param name="sAction">This is a string that is pulled from an xml configuration file that should have a unique action throughout Paradigm. This
		/// action is used to validate security for a user.</param>
		/// <param name="VendorID">Id of a vendor</param>
		/// <returns>Boolean value</returns>
		public bool ValidateSecurity(string sAction, int VendorID)
		{
            return ValidateSecurity(sAction, VendorID, false);
		}
        /// <summary>
        /// Looks up sAction in the vendor's security document. If a value attribute is present,
        /// "true", "1" or "3" grant access and any other value denies it. If the vendor has no
        /// document, the node is missing, the attribute is missing or sAction is empty,
        /// defaultValue is returned.
        /// </summary>
        private bool ValidateSecurity(string sAction, int VendorID, bool defaultValue)
        {
            // The stored documents (values included) were lowercased when they were loaded; the parser
            // lowercases the action, which it reads as an XPath relative to the root element.
            m_alSecurityXML.TryGetValue(VendorID, out var xmlDoc);
            return UserSecurityParser.ValidateSecurity(xmlDoc, sAction, defaultValue);
        }
		/// <summary>
		/// Overrides the ToString method and returns the username. This instance is set from the Users form.
		/// </summary>
		/// <returns>String with the username.</returns>
		public override string ToString()
		{
			return UserName;
		}
		/// <summary>
		/// Given an xml tag it searches for existing security in the Security field and if 
		/// the value is true or false sets the return value to true or false respectively. 
		/// If no security for the specified tag exists the return value is set to NULL
		/// </summary>
		/// <param name="NodeName">This is the name of the xml tag that is used to validate security</param>
		/// <returns>Returns a string index of true, false, or null</returns>
		/// <remarks>
		/// There is a Security module in the ZALDETIAWebServices that deals with paradigm plus security. It consists
		/// of a GetSecurityValues web method and a GetSecurityValuesDS method. The GetSecurityValues method calls the 
		/// GetSecurityValuesDS method and returns the XML string representation of the DataSet that the GetSecurityValuesDS 
		/// method returns. By default, ZALDETIA sets up all the functionality tags, including locked cells in the finat or webjsls 
		/// files to have a value of false (except for one or two special cases). When the user tries to access those locations 
		/// the validateSecurity function in vbfunctions.vb returns a value of false if a user id does not exist in the Security
		/// resource field of the resource table. 
		/// </remarks>
		/// <example>
		/// This example shows the record from the Resources table in which the Reosurce field shows the specific
		/// security access the user has. The default security state is false on everything. 
		/// <code>
		///	&lt;security type=&quot;all&quot; value=&quot;false&quot;&gt;
		///		&lt;ManufacturerReceiveDate value=&quot;false&quot;/&gt;
		///		&lt;cbopriority value=&quot;false&quot;/&gt;
		///		&lt;delivery value=&quot;false&quot;/&gt;
		///		&lt;main value=&quot;false&quot;/&gt;
		///		&lt;producttype value=&quot;false&quot;/&gt;
		///		&lt;checkweb value=&quot;false&quot;/&gt;
		///		&lt;openquote value=&quot;false&quot;/&gt;
		///		&lt;finaledit value=&quot;false&quot;/&gt;
		///	&lt;/security&gt;
		///	 </code> 
		///	 </example>
		public string GetSecurityValue(string NodeName)
		{
			// Returns an empty string when there is no security XML or no matching node.
			string m_sCheckTextResult = ""; //value tied to securityXML that we return"
			XmlDocument m_xSecurity = new XmlDocument();
			// This reads the raw securityXML rather than the lowercased cached document, so
			// NodeName is case-sensitive against the original text.
			if (securityXML != null  && securityXML.Length >0)
			{
				m_xSecurity.LoadXml(securityXML);
				XmlNode m_xNode;
				m_xNode = m_xSecurity.SelectSingleNode(NodeName);
				if (m_xNode != null)
				{
					// When the node has attributes, the first attribute's value is returned
					// whatever its name; otherwise the node's inner text is returned.
					if (m_xNode.Attributes.Count > 0)
						m_sCheckTextResult = m_xNode.Attributes[0].Value;
					else
						m_sCheckTextResult = m_xNode.InnerText;
				}
			}
			return m_sCheckTextResult;
		}
        /// <summary>
        /// Sets the Value for the entry whose Name equals Name under ConfiguratorNameValues. If
        /// there is no such entry it adds a Name/Value pair, and if there is no
        /// ConfiguratorNameValues element it creates one. Nothing happens when
        /// ConfiguratorSecurityXML is null or empty.
        /// </summary>
        public void UpdateUserSecurityForConfigurator(string Name, string sProject)
        {
            bool found = false;
            XmlDocument m_xConfiguratorSecurity = new XmlDocument();

            if (this.ConfiguratorSecurityXML != null && this.ConfiguratorSecurityXML.Length > 0)
            {
                // Whitespace is kept so the rewritten XML differs from the input only in the
                // edited entry.
                m_xConfiguratorSecurity.PreserveWhitespace = true;
                m_xConfiguratorSecurity.LoadXml(this.ConfiguratorSecurityXML);
                XmlNode m_xSecurity;

                XmlNode m_xConfiguratorNameValues = m_xConfiguratorSecurity.DocumentElement.SelectSingleNode("ConfiguratorNameValues");

                if (m_xConfiguratorNameValues != null)
                {
                    foreach (XmlNode node in m_xConfiguratorNameValues)
                    {
                        m_xSecurity = node.SelectSingleNode("Name");

                        // Only the first entry with a matching Name is changed; later duplicates
                        // are left alone.
                        if (m_xSecurity != null && m_xSecurity.InnerText == Name)
                        {
                            found = true;
                            m_xSecurity = node.SelectSingleNode("Value");

                            if (m_xSecurity != null)
                            {
                                m_xSecurity.InnerText = sProject;
                                break;
                            }
                            else
                            {
                                XmlNode newElem = m_xConfiguratorSecurity.CreateElement("Value");
                                newElem.InnerText = sProject;

                                node.AppendChild(newElem);

                                break;
                            }
                        }
                    }

                    if (!found)
                    {
                        XmlNode newElem = m_xConfiguratorSecurity.CreateElement("ConfiguratorNameValue");

                        m_xConfiguratorNameValues.AppendChild(newElem);

                        XmlNode newName = m_xConfiguratorSecurity.CreateElement("Name");
                        newName.InnerText = Name;
                        newElem.AppendChild(newName);

                        XmlNode newValue = m_xConfiguratorSecurity.CreateElement("Value");
                        newValue.InnerText = sProject;
                        newElem.AppendChild(newValue);
                    }
                }
                else //ConfiguratorNameValue node was not found
                {
                    XmlNode newNode = m_xConfiguratorSecurity.CreateElement("ConfiguratorNameValues");

                    m_xConfiguratorSecurity.DocumentElement.AppendChild(newNode);

                    XmlNode newElem = m_xConfiguratorSecurity.CreateElement("ConfiguratorNameValue");

                    newNode.AppendChild(newElem);

                    XmlNode newName = m_xConfiguratorSecurity.CreateElement("Name");
                    newName.InnerText = Name;
                    newElem.AppendChild(newName);

                    XmlNode newValue = m_xConfiguratorSecurity.CreateElement("Value");
                    newValue.InnerText = sProject;
                    newElem.AppendChild(newValue);
                }

                // The edited document is written back as a string. The DOM is rebuilt from that
                // string on every call.
                this.ConfiguratorSecurityXML = m_xConfiguratorSecurity.OuterXml;
            }
        }
        /// <summary>
        /// When ResetAppPrefs is false, the existing ApplicationPrefs object is kept. Every other
        /// field goes back to its initial value, including the security dictionary, which becomes
        /// empty.
        /// </summary>
        public void Reset(bool ResetAppPrefs)
        {
            this.InitializeVariables(
                ResetAppPrefs,
                m_eDefaultStartTab,
                m_bAlwaysUseConfigDefaultTab,
                m_eDefaultLineView,
                m_bShowChildLines,
                m_iLineItemControlToolTipSize);
        }
        #region Class Properties
        /// <summary>
        /// Controls how the quote application will display the Warnings print options for the Email form
        /// and the Warnings print options for the Check Pricing warnings grid control.
        /// </summary>
        public MarkupDisplayTypes MarkupDisplayType
        {
            get { return eMarkupDisplayType; }
            set { eMarkupDisplayType = value; }
        }

        /// <summary>
        /// holds the webconfig section name that was added to the client data collector
        /// too control specific performance metrics collected
        /// </summary>
        public string PerformanceProfile { get; set; }
        /// <summary>
        /// Property that holds the username for logging in.
        /// </summary>
        public string UserName
        {
            get { return sUserName; }
            set { sUserName = value; }
        }
        /// <summary>
        /// Indicates whether the application is in LocalMode.
        /// </summary>
        public bool LocalMode
        {
            get { return fLocalMode; }
            set { fLocalMode = value; }
        }

        /// <summary>
        /// This is the current login password. Once the login checking is done 
        /// the Password is cleared out and the HashedPassword has a value. 
        /// </summary>
        public string Password
        {
            get { return sPassword; }
            set { sPassword = value; }
        }

        // OWASP Password Storage, NIST 800-63B 5.1.1.2
        public byte[] HashedPassword
        {
            get { return btHashedPassword; }
            set { btHashedPassword = value; }
        }

        // OWASP Password Storage, NIST 800-63B 5.1.1.2
        public byte[] Salt
        {
            get { return btSalt; }
            set { btSalt = value; }
        }

        /// <summary>
        /// email address of the user.
        /// </summary>
        public string Email
        {
            get { return sEmail; }
            set { sEmail = value; }
        }

        public int RemoteSQLServerID
        {
            get { return m_iRemoteSQLServerID; }
            set { m_iRemoteSQLServerID = value; }
        }
        /// <summary>
        /// sesion cookie. Set from the client for WEB Login
        /// </summary>
        public SessionCookie SessionCookie { get; set; }
        /// <summary>
        /// UserID of the user
        /// </summary>
        public Guid UserID
        {
            get { return gUserID; }
            set { gUserID = value; }
        }

        /// <summary>
        /// Flag indicating whether or not the user is a manufacturer.
        /// </summary>
        public bool Manufacturer
        {
            get { return bManufacturer; }
            set { bManufacturer = value; }
        }

        /// <summary>
        /// Group to which the user has been assigned.
        /// </summary>
        public Guid GroupID
        {
            get { return gGroupID; }
            set { gGroupID = value; }
        }

        /// <summary>
        /// Sales rep to which the user has been assigned.
        /// </summary>
        public Guid SalesRepID
        {
            get { return m_gSalesRepID; }
            set { m_gSalesRepID = value; }
        }

        public string IntegrationID
        {
            get;
            set;
        }

        /// <summary>
        /// Name of the comapny to which the user is affiliated.
        /// </summary>
        public string CompanyName
        {
            get { return m_sCompanyName; }
            set { m_sCompanyName = value; }
        }

        /// <summary>
        /// Company address 1. This controls the printing of a user's address line 1 on a PDF report. 
        /// In the folder "shared/reportssql" open the file "managedreports.xsl" and search for 
        /// "company-address1".
        /// </summary>
        public string CompanyAddress1
        {
            get { return m_sCompanyAddress1; }
            set { m_sCompanyAddress1 = value; }
        }

        /// <summary>
        /// Company address 2. This controls the printing of a user's address line 2 on a PDF report. 
        /// In the folder "shared/reportssql" open the file "managedreports.xsl" and search for 
        /// "company-address2".
        /// </summary>
        public string CompanyAddress2
        {
            get { return m_sCompanyAddress2; }
            set { m_sCompanyAddress2 = value; }
        }
        public string CompanyAddress3
        {
            get { return m_sCompanyAddress3; }
            set { m_sCompanyAddress3 = value; }
        }

        /// <summary>
        /// City to which the company is located.
        /// </summary>
        public string CompanyCity
        {
            get { return m_sCompanyCity; }
            set { m_sCompanyCity = value; }
        }

        /// <summary>
        /// State to which the company is located. This field is also used in conjunction
        /// to set the production and shipping dates in the Production Schedule Changes
        /// Control.
        /// </summary>
        public string CompanyState
        {
            get { return m_sCompanyState; }
            set { m_sCompanyState = value; }
        }

        /// <summary>
        /// Company fax number. This controls the printing of the users fax number on a 
        /// PDF report. In the folder “shared/reportssql” open the file “managedreports.xsl” and search for 
        /// “company-fax”.
        /// </summary>
        public string CompanyFax
        {
            get { return m_sCompanyFax; }
            set { m_sCompanyFax = value; }
        }

        /// <summary>
        /// Company phone number. This controls the printing of the users phone number on a 
        /// PDF report. In the folder “shared/reportssql” open the file “managedreports.xsl” and search for 
        /// “company-phone”.
        /// </summary>
        public string CompanyPhone
        {
            get { return m_sCompanyPhone; }
            set { m_sCompanyPhone = value; }
        }

        /// <summary>
        /// Zip code to which the company is located.
        /// </summary>
        public string CompanyZip
        {
            get { return m_sCompanyZip; }
            set { m_sCompanyZip = value; }
        }

        /// <summary>
        /// Congfigurator development may use this to set the contact's company email address on quotes and orders.
        /// In the folder "shared/webxml" open the quote.xml file and search for "QuoteEmail".
        /// </summary>
        public string CompanyEmail
        {
            get { return m_sCompanyEmail; }
            set { m_sCompanyEmail = value; }
        }

        /// <summary>
        /// Congfigurator development may use this for onverride the server name on production print.
        /// </summary>
        public string UserFullName
        {
            get { return m_sUserFullName; }
            set { m_sUserFullName = value; }
        }
        /// <summary>
        /// Congfigurator development may use this for onverride the server name on production print.
        /// </summary>
        public string UserFirstName
        {
            get { return m_sUserFirstName; }
            set { m_sUserFirstName = value; }
        }
        /// <summary>
        /// Congfigurator development may use this for onverride the server name on production print.
        /// </summary>
        public string UserLastName
        {
            get { return m_sUserLastName; }
            set { m_sUserLastName = value; }
        }
        /// <summary>
        /// Address of the contact. This controls the printing of the contact's address line 1 on a PDF report. In the folder "shared/reportssql" open the file "managedreports.xsl" and search for 
        /// "contact-add1". 
        /// </summary>
        public string UserAddress1
        {
            get { return m_sUserAddress1; }
            set { m_sUserAddress1 = value; }
        }
        /// <summary>
        /// Address of the contact. This controls the printing of the contact's address line 2 on a PDF report. In the folder "shared/reportssql" open the file "managedreports.xsl" and search for 
        /// "contact-add2". 
        /// </summary>
        public string UserAddress2
        {
            get { return m_sUserAddress2; }
            set { m_sUserAddress2 = value; }
        }

        public string UserCity
        {
            get { return m_sUserCity; }
            set { m_sUserCity = value; }
        }
        /// <summary>
        /// Congfigurator development may use this for onverride the server name on production print.
        /// </summary>
        public string UserState
        {
            get { return m_sUserState; }
            set { m_sUserState = value; }
        }
        /// <summary>
        /// Congfigurator development may use this for onverride the server name on production print.
        /// </summary>
        public string UserZip
        {
            get { return m_sUserZip; }
            set { m_sUserZip = value; }
        }
        /// <summary>
        /// Company fax number. This controls the printing of the users fax number on a 
        /// PDF report. In the folder “shared/reportssql” open the file “managedreports.xsl” and search for 
        /// “contact-fax”.
        /// </summary>
        public string UserFax
        {
            get { return m_sUserFax; }
            set { m_sUserFax = value; }
        }
        /// <summary>
        /// Company phone number. This controls the printing of the users phone number on a 
        /// PDF report. In the folder “shared/reportssql” open the file “managedreports.xsl” and search for 
        /// “contact-phone”.
        /// </summary>
        public string UserPhone
        {
            get { return m_sUserPhone; }
            set { m_sUserPhone = value; }
        }

        /// <summary>
        /// Possible values are 0-Active, 1-Not Active. If the user status changes to active after logging in the client is notified, the Restart Application message box appears and the User::MarkupGrid class closes the application.
        /// </summary>
        public int UserStatus
        {
            get { return m_iStatus; }
            set { m_iStatus = value; }
        }

        /// <summary>
        /// Loads  the window store default
        /// </summary>
        public int WindowStoreDefaultID
        {
            get { return m_iWindowStoreDefaultID; }
            set { m_iWindowStoreDefaultID = value; }
        }

        /// <summary>
        /// The business segment default id
        /// </summary>
        public int BusinessSegmentDefaultID
        {
            get { return m_iBusinessSegmentDefaultID; }
            set { m_iBusinessSegmentDefaultID = value; }
        }

        /// <summary>
        /// Holds the xml representation of the users configurator security levels.
        /// </summary>
        public string ConfiguratorSecurityXML
        {
            get { return (this.m_sConfiguratorSecurityXML); }
            set { this.m_sConfiguratorSecurityXML = value; }
        }
        /// <summary>
        /// Will be true is local favorite data is up to date
        /// </summary>
        public bool IsFavoriteLocalDataUpToDate { get; set; }

        /// <summary>
        /// Holds the xml representation of the users' security level.
        /// </summary>
        public string SecurityXML
        {
            get { return securityXML; }
            // The whole string is lowercased before parsing, so element names and attribute values
            // in the cached document are all lowercase. The raw value kept in securityXML is not
            // lowercased. A null or empty value leaves any earlier vendor-0 document in the
            // dictionary.
            set
            {
                securityXML = value;
                if (securityXML != null && securityXML.Length > 0)
                {
                    XmlDocument m_xSecurity = new XmlDocument();
                    m_xSecurity.LoadXml(securityXML.ToLower());
                    // The old entry is removed first because Dictionary.Add throws on a duplicate
                    // key.
                    if (m_alSecurityXML.ContainsKey(0))
                        m_alSecurityXML.Remove(0);
                    m_alSecurityXML.Add(0,m_xSecurity);
                }
            }
        }

        /// <summary>
        /// Replaces the security document of each vendor in VendorSecurity. An empty string removes
        /// the vendor's entry, so ValidateSecurity falls back to its default for that vendor.
        /// </summary>
        public void SetUserSecurity(Dictionary<int, string> VendorSecurity)
        {
            foreach (int vendorId in VendorSecurity.Keys)
            {
                if (m_alSecurityXML.ContainsKey(vendorId))
                    m_alSecurityXML.Remove(vendorId);
                XmlDocument m_xSecurity = new XmlDocument();
                VendorSecurity.TryGetValue(vendorId, out var secXml);
                if (secXml != string.Empty)
                {
                    // This is lowercased for the same reason as in the SecurityXML setter:
                    // ValidateSecurity lowercases the action it looks up.
                    m_xSecurity.LoadXml(secXml.ToLower());
                    m_alSecurityXML.Add(vendorId, m_xSecurity);
                }
            }
        }
        /// <summary>
        /// Youp can create an amazing LDAP or other authentication class here and then cast it - when you break for your authentication libs use this to store
        /// whatever you want!
        /// </summary>
        public object AuthenticateObject
        {
            get { return this.oAuth; }
            set { this.oAuth = value; }
        }

        /// <summary>
        /// Last date and time at which the Check Pricing cock information was updated
        /// </summary>
        public DateTime LastUpdate
        {
            get { return lastupdate; }
            set { lastupdate = value; }
        }
        /// <summary>
        /// last date and time that the MessageOfTheDay was checked
        /// </summary>
        public DateTime LastMsgOfTheDayUpdated
        {
            get { return dtLastMsgOfTheDayUpdated; }
            set { dtLastMsgOfTheDayUpdated = value; }
        }

        
        /// <summary>
        /// XML file that defines the header of the check pricing grid.
        /// </summary>
        public string QuoteHeaderConfigXML
        {
            get { return quoteheaderconfigxml; }
            set { quoteheaderconfigxml = value; }
        }
        /// <summary>
        /// Holds the user specified projects. This is the XML file that shows up in project task pane.
        /// </summary>
        public string ProjectsXML
        {
            get { return sProjectsXML; }
            set
            {
                // The value is also pushed into the application preferences, but only when the
                // preferences exist and the value is not empty. An empty value does not clear the
                // preferences copy.
                sProjectsXML = value;
                if (oPrefs != null && !string.IsNullOrEmpty(sProjectsXML))
                {
                    oPrefs.ProjectsXML = value;
                }
            }
        }


        /// <summary>
        /// Holds the proxy settings used for this application
        /// </summary>
        public clsProxySettings ProxySettings
        {
            get { return this.oProxy; }
            set { this.oProxy = value; }
        }

        /// <summary>
        /// holds a Application Preferences data structure
        /// </summary>
        public ApplicationPrefs.ApplicationPrefs ApplicationPreferences
        {
            get { return oPrefs; }
            set { oPrefs = value; }
        }

        /// <summary>
        /// machine id that maps to the user's local machine id
        /// </summary>
        public Guid MachineID
        {
            get { return this.oMachineID; }
            set { this.oMachineID = value; }
        }

        /// <summary>
        ///  
        ///  If both the Min Markup Pct and Max Markup Pct are greater than 0.00 in the Users table, then the user will only see the Min/Max Markup Pct radio button on the Sell Prices tab and financial information for this option in the website. If they are both null or equal zero and min and max amt is greater than zero, then the Min/Max Markup Amt option will be available on the Sell Prices tab.
        /// </summary>
        public float MinMarkupPct
        {
            get { return this.m_fMinMarkupPct; }
            set { this.m_fMinMarkupPct = value; }
        }

        /// <summary>
        /// 
        /// If both the Min Markup Pct and Max Markup Pct are greater than 0.00 in the Users table, then the user will only see the Min/Max Markup Pct radio button on the Sell Prices tab and financial information for this option in the website. If they are both null or equal zero and min and max amt is greater than zero, then the Min/Max Markup Amt option will be available on the Sell Prices tab.
        /// </summary>
        public float MaxMarkupPct
        {
            get { return this.m_fMaxMarkupPct; }
            set { this.m_fMaxMarkupPct = value; }
        }

        /// <summary>
        /// 
        /// If both the Min Markup Pct and Max Markup Pct are greater than 0.00 in the Users table, then the user will only see the Min/Max Markup Pct radio button on the Sell Prices tab and financial information for this option in the website. If they are both null or equal zero and min and max amt is greater than zero, then the Min/Max Markup Amt option will be available on the Sell Prices tab.
        /// </summary>
        public float MinMarkupAmt
        {
            get { return this.m_fMinMarkupAmt; }
            set { this.m_fMinMarkupAmt = value; }
        }

        /// <summary>
        /// 
        /// If both the Min Markup Pct and Max Markup Pct are greater than 0.00 in the Users table, then the user will only see the Min/Max Markup Pct radio button on the Sell Prices tab and financial information for this option in the website. If they are both null or equal zero and min and max amt is greater than zero, then the Min/Max Markup Amt option will be available on the Sell Prices tab.
        /// </summary>
        public float MaxMarkupAmt
        {
            get { return this.m_fMaxMarkupAmt; }
            set { this.m_fMaxMarkupAmt = value; }
        }

        /// <summary>
        /// Fixed Markup Amt value
        /// </summary>
        public float TwoStepMarkupAmt
        {
            get { return this.m_fTwoStepMarkupAmt; }
            set { this.m_fTwoStepMarkupAmt = value; }
        }

        /// <summary>
        /// Fixed Markup Pct value
        /// </summary>
        public float TwoStepMarkupPct
        {
            get { return this.m_fTwoStepMarkupPct; }
            set { this.m_fTwoStepMarkupPct = value; }
        }

        /// <summary>
        /// Property of Client Default.
        /// </summary>
        public Guid ClientDefaultID
        {
            get { return this.m_gClientDefaultID; }
            set { this.m_gClientDefaultID = value; }
        }

        /// <summary>
        /// List of IDs for the sales reps that the manufacturer is associated with in the SalesRepsManufacturers table.
        /// </summary>
        public List<Guid> SalesRepIDs
        {
            get { return m_alSalesRepIDs; }
            set { m_alSalesRepIDs = value; }
        }

        /// <summary>
        /// list of brand IDs the user is associated with
        /// </summary>
        public List<int> BrandIDs
        {
            get { return m_lBrandIDs; }
            set { m_lBrandIDs = value; }
        }

        /// <summary>
        /// Password expiration date in the format yyyy-MM-dd
        /// </summary>
        public DateTime PasswordExpirationDate
        {
            get { return m_dtPasswordExpirationDate; }
            set { m_dtPasswordExpirationDate = value; }
        }
        /// <summary>
        /// Only available for non-production development
        /// </summary>
        public bool Engineer
        {
            get { return m_bEngineer; }
            set { this.m_bEngineer = value; }
        }

        public string Custom6
        {
            get { return m_sCustom6; }
            set { m_sCustom6 = value; }
        }

        /// <summary>
        /// Default the data cache options using the impersonated user
        /// </summary>
        public DataCacheOptions CacheOptions
        {
            get { return m_oDataCachOptions; }
            // Stores a new DataCacheOptions built from the value, so the caller's instance and
            // this user's copy are separate objects.
            set { m_oDataCachOptions = new DataCacheOptions(value); }
        }
        /// <summary>
        /// The user's product knowledge (PK) key; 0 when none is set (214 formNewClient asks before saving a new client then).
        /// </summary>
        public int PKUserKey { get; set; }

        /// <summary>
        /// default the parent branch field
        /// </summary>
        public int ParentBranchDefault
        {
            get { return m_iParentBranchDefaultID; }
            set { m_iParentBranchDefaultID = value; }
        }
        /// <summary>
        /// Multi-valued user parameter that restricts the parent branch list of values for this user
        /// </summary>
        public List<int> ParentBranchList
        {
            get { return m_sParentBranchIDList; }
            set { m_sParentBranchIDList = value; }
        }

        /// <summary>
        /// Set the content of the user based on the user login type
        /// </summary>
        public UserContexts UserContext
        {
            get { return m_eUserContext; }
            set { m_eUserContext = value; }
        }

        public NameValue.clsNameValueList LicenseIDs
        {
            get { return m_alLicenseIDs; }
            set { m_alLicenseIDs = value; }
        }

        public string CustomerSystemUserID { get; set; }
        public string CustomerSystemUserFirstName { get; set; }
        public string CustomerSystemUserLastName { get; set; }
        public string CustomerSystemUserRole { get; set; }


        // ZALDETIA-54 : Check point to detect if the client is going to enable TFA during quarenteen
        public bool TwoStep { get; set; }

        public string CellPhoneNumber { get; set; }

        public LimitedActionsGroupInfo LimitedActionsInfo { get; set; }

        /// <summary>
        /// Indicates whether or not the current session is impersonated by a user with support access.
        /// </summary>
        public bool ImpersonatedSession { get; set; }

        /// <summary>
        /// If in an impersonated session, holds the user ID of the user with support access who is impersonating the current user.
        /// If not, this is the empty guid.
        /// </summary>
        public Guid SupportUserID { get; set; }

        /// <summary>
        /// If in an impersonated session, holds the username of the user with support access who is impersonating the current user.
        /// If not, this is null.
        /// </summary>
        public string SupportUserName { get; set; }

        /// <summary>
        /// If in an impersonated session, holds the plain text password of the user with support access who is impersonating the current user.
        /// If not, this is an empty string.
        /// </summary>
        public string SupportUserPassword { get; set; }

        /// <summary>
        /// If in an impersonated session, holds the salt of the user with support access who is impersonating the current user for self service endpoints.
        /// If not, this is an null.
        /// </summary>
        public byte[] SupportUserSalt { get; set; }

        /// <summary>
        /// If in an impersonated session, holds the hashed password of the user with support access who is impersonating the current user for self service endpoints.
        /// If not, this is null.
        /// </summary>
        public byte[] SupportUserHashedPassword { get; set; }

        public bool ManufacturerRestrictedClients { get; set; }

        public clsUserPropertiesForSync SyncProperties { get; set; }
        #endregion

        #region Private Methods

        /// <summary>
        /// Fills the object from the serialization.
        /// </summary>
        /// <param name="serializedData"></param>
        public void LoadSerialization(string serializedData)
        {
            // A null or empty string leaves the object unchanged.
            if (string.IsNullOrEmpty(serializedData)) return;
            var xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.LoadXml(serializedData);
            this.LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Only element children of rootNode are read. Names are matched case-sensitively, and
        /// elements with no case here are ignored. Guid, float and date values are parsed without
        /// TryParse, so malformed text throws partway through and leaves the earlier fields already
        /// set.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode rootNode)
        {
            // Invariant culture matches the way GetSerialization writes floats and dates, so a
            // value like "1.5" reads back the same on any server locale.
            IFormatProvider ifp = CultureInfo.InvariantCulture;
            int iValue = 0;
            bool bValue = false;
            foreach (XmlNode elementNode in rootNode.ChildNodes)
            {
                if (elementNode.NodeType == XmlNodeType.Element)
                {
                    //MIC-4420 this was done non-case sensitively... and now it has been corrected
                    switch (elementNode.Name)
                    {                        
                        case "userid":
                            {
                                this.gUserID = new Guid(elementNode.InnerText);
                                break;
                            }
                        case "machineid":
                            {
                                this.oMachineID = new Guid(elementNode.InnerText);
                                break;
                            }
                        case "groupid":
                            {
                                this.gGroupID = new Guid(elementNode.InnerText);
                                break;
                            }
                        case "SalesRepID":
                            {
                                this.SalesRepID = new Guid(elementNode.InnerText);
                                break;
                            }
                        case "IntegrationID":
                            {
                                this.IntegrationID = elementNode.InnerText;
                                break;
                            }
                        case "username":
                            {
                                this.UserName = elementNode.InnerText;
                                break;
                            }
                        case "password":
                            {
                                this.Password = elementNode.InnerText;
                                break;
                            }
                        case "HashedPassword":
                            {
                                this.HashedPassword = Convert.FromBase64String(elementNode.InnerText);
                                break;
                            }
                        case "Salt":
                            {
                                this.Salt = Convert.FromBase64String(elementNode.InnerText);
                                break;
                            }
                        case "email":
                            {
                                this.Email = elementNode.InnerText;
                                break;
                            }
                        case "markupdisplaytype":
                            {
                                if (int.TryParse(elementNode.InnerText, out iValue))
                                {
                                    this.MarkupDisplayType = (MarkupDisplayTypes)iValue;
                                }
                                break;
                            }
                        case "PerformanceProfile":
                            {
                                this.PerformanceProfile = elementNode.InnerText;
                                break;
                            }
                        case "SessionCookie":
                            {
                                this.SessionCookie = new SessionCookie();
                                this.SessionCookie.LoadSerialization(elementNode.InnerText);
                                break;
                            }
                        case "securityxml":
                            {
                                // InnerXml is used because GetSerialization writes these XML
                                // fields raw, so they arrive as child markup rather than text.
                                // Going through the property setter also rebuilds the vendor-0
                                // security document.
                                this.SecurityXML = elementNode.InnerXml;
                                break;
                            }
                        case "quoteheaderconfigxml":
                            {
                                this.QuoteHeaderConfigXML = elementNode.InnerXml;
                                break;
                            }
                        case "projectsxml":
                            {
                                // Skips the setter, so an empty element does not overwrite
                                // ProjectsXML.
                                if (string.IsNullOrEmpty(elementNode.InnerXml)) continue;
                                this.ProjectsXML = elementNode.InnerXml;
                                break;
                            }
                        case "configuratorsecurityxml":
                            {
                                this.ConfiguratorSecurityXML = elementNode.InnerXml;
                                break;
                            }
                        case "localmode":
                            {
                                if (bool.TryParse(elementNode.InnerText, out bValue))
                                {
                                    this.LocalMode = bValue;
                                }
                                break;
                            }
                        case "manufacturer":
                            {
                                if (bool.TryParse(elementNode.InnerText, out bValue))
                                {
                                    this.Manufacturer = bValue;
                                }
                                break;
                            }
                        case "custom6":
                            {
                                this.Custom6 = elementNode.InnerText;
                                break;
                            }
                        case "minmarkuppct":
                            {
                                this.MinMarkupPct = float.Parse(elementNode.InnerText, ifp);
                                break;
                            }
                        case "maxmarkuppct":
                            {
                                this.MaxMarkupPct = float.Parse(elementNode.InnerText, ifp);
                                break;
                            }
                        case "minmarkupamt":
                            {
                                this.MinMarkupAmt = float.Parse(elementNode.InnerText, ifp);
                                break;
                            }
                        case "maxmarkupamt":
                            {
                                this.MaxMarkupAmt = float.Parse(elementNode.InnerText, ifp);
                                break;
                            }
                        case "twostepmarkupamt":
                            {
                                this.TwoStepMarkupAmt = float.Parse(elementNode.InnerText, ifp);
                                break;
                            }
                        case "twostepmarkuppct":
                            {
                                this.TwoStepMarkupPct = float.Parse(elementNode.InnerText, ifp);
                                break;
                            }
                        case "lastupdate":
                            {
                                this.LastUpdate = DateTime.Parse(elementNode.InnerText, ifp);
                                break;
                            }
                        case "companyaddress1":
                            {
                                this.CompanyAddress1 = elementNode.InnerText;
                                break;
                            }
                        case "companyaddress2":
                            {
                                this.CompanyAddress2 = elementNode.InnerText;
                                break;
                            }
                        case "companyaddress3":
                            {
                                this.CompanyAddress3 = elementNode.InnerText;
                                break;
                            }
                        case "companycity":
                            {
                                this.CompanyCity = elementNode.InnerText;
                                break;
                            }
                        case "companyemail":
                            {
                                this.CompanyEmail = elementNode.InnerText;
                                break;
                            }
                        case "companyfax":
                            {
                                this.CompanyFax = elementNode.InnerText;
                                break;
                            }
                        case "companyname":
                            {
                                this.CompanyName = elementNode.InnerText;
                                break;
                            }
                        case "companyphone":
                            {
                                this.CompanyPhone = elementNode.InnerText;
                                break;
                            }
                        case "companystate":
                            {
                                this.CompanyState = elementNode.InnerText;
                                break;
                            }
                        case "companyzip":
                            {
                                this.CompanyZip = elementNode.InnerText;
                                break;
                            }
                        case "userfullname":
                            {
                                this.UserFullName = elementNode.InnerText;
                                break;
                            }
                        case "userfirstname":
                            {
                                this.UserFirstName = elementNode.InnerText;
                                break;
                            }
                        case "userlastname":
                            {
                                this.UserLastName = elementNode.InnerText;
                                break;
                            }
                        case "useraddress1":
                            {
                                this.UserAddress1 = elementNode.InnerText;
                                break;
                            }
                        case "useraddress2":
                            {
                                this.UserAddress2 = elementNode.InnerText;
                                break;
                            }
                        case "usercity":
                            {
                                this.UserCity = elementNode.InnerText;
                                break;
                            }
                        case "userstate":
                            {
                                this.UserState = elementNode.InnerText;
                                break;
                            }
                        case "userzip":
                            {
                                this.UserZip = elementNode.InnerText;
                                break;
                            }
                        case "userfax":
                            {
                                this.UserFax = elementNode.InnerText;
                                break;
                            }
                        case "userphone":
                            {
                                this.UserPhone = elementNode.InnerText;
                                break;
                            }
                        case "lastmsgofthedayupdated":
                            {
                                this.LastMsgOfTheDayUpdated = DateTime.Parse(elementNode.InnerText, ifp);
                                break;
                            }
                        case "applicationpreferences":
                            {
                                // ApplicationPreferences must be non-null here. It is set by the
                                // constructor, and by Reset(true).
                                this.ApplicationPreferences.LoadSerialization(elementNode);
                                break;
                            }
                        case "DataCacheOptions":
                            {
                                this.CacheOptions.LoadSerialization(elementNode.OuterXml);
                                break;
                            }
                        case "passwordexpirationdate":
                            {
                                // This must match the "yyyy-MM-dd" format used in
                                // GetSerialization, because ParseExact rejects any other form.
                                this.PasswordExpirationDate = DateTime.ParseExact(elementNode.InnerText, "yyyy-MM-dd", ifp);
                                break;
                            }
                        case "AssociatedSalesRepIDs":
                            {
                                if (elementNode.ChildNodes != null && elementNode.ChildNodes.Count > 0)
                                {
                                    foreach (XmlNode repNode in elementNode.ChildNodes)
                                    {
                                        if (repNode.NodeType == XmlNodeType.Element && repNode.Name == "AssociatedSalesRepID")
                                        {
                                            // IDs are appended to the existing list without a
                                            // duplicate check, so loading into an object that
                                            // already holds rep IDs adds them again.
                                            SalesRepIDs.Add(new Guid(repNode.InnerText));
                                        }
                                    }
                                }
                                break;
                            }
                        case "BrandIDs":
                            {
                                if (elementNode.ChildNodes != null && elementNode.ChildNodes.Count > 0)
                                {
                                    foreach (XmlNode brandNode in elementNode.ChildNodes)
                                    {
                                        if (brandNode.NodeType == XmlNodeType.Element && brandNode.Name == "BrandID" && int.TryParse(brandNode.InnerText, out var brandID))
                                        {
                                            // Brand IDs are de-duplicated, and entries that are
                                            // not integers are skipped.
                                            if (!m_lBrandIDs.Contains(brandID)) m_lBrandIDs.Add(brandID);
                                        }
                                    }
                                }
                                break;
                            }
                        case "UserContext":
                            {
                                // Enum.Parse throws when the name is not a UserContexts member.
                                // The name is written with ToString in GetSerialization.
                                this.UserContext = (UserContexts)System.Enum.Parse(typeof(UserContexts), elementNode.InnerText);
                                break;
                            }
                        case "LicenseIDs":
                            {
                                this.LicenseIDs.LoadSerialization(elementNode.InnerXml);
                                break;
                            }
                        case "TwoStep":
                            {
                                this.TwoStep = Convert.ToBoolean(elementNode.InnerText);
                                break;
                            }
                        case "CellPhoneNumber":
                            {
                                this.CellPhoneNumber = elementNode.InnerText;
                                break;
                            }
                        case "ImpersonatedSession":
                            {
                                this.ImpersonatedSession = Convert.ToBoolean(elementNode.InnerText);
                                break;
                            }
                        case "SupportUserID":
                            {
                                this.SupportUserID = new Guid(elementNode.InnerText);
                                break;
                            }
                        case "SupportUserName":
                            {
                                this.SupportUserName = elementNode.InnerText;
                                break;
                            }
                        case "SupportUserPassword":
                            {
                                this.SupportUserPassword = elementNode.InnerText;
                                break;
                            }
                        case "SupportUserSalt":
                            {
                                // FromBase64String throws on text that is not valid Base64. It
                                // never returns null, so the value is always assigned when parsing
                                // succeeds.
                                var supportUserSalt = Convert.FromBase64String(elementNode.InnerText);
                                if (supportUserSalt != null)
                                {
                                    SupportUserSalt = supportUserSalt;
                                }
                                break;
                            }
                        case "SupportUserHashedPassword":
                            {
                                var supportUserHashedPassword = Convert.FromBase64String(elementNode.InnerText);
                                if (supportUserHashedPassword != null)
                                {
                                    SupportUserHashedPassword = supportUserHashedPassword;
                                }
                                break;
                            }
                        case "ManufacturerRestrictedClients":
                            {
                                this.ManufacturerRestrictedClients = Convert.ToBoolean(elementNode.InnerText);
                                break;
                            }
                    }
                }
            }
        }

        /// <summary>
        /// Writes the profile as a UserInformation element. Element names must stay in step with
        /// the cases in LoadSerialization.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbResult = new StringBuilder();
            // The settings come from XmlSettingHelper; whatever they set, such as an XML
            // declaration or indentation, ends up in the returned string.
            using (XmlWriter writer = XmlWriter.Create(sbResult, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement("UserInformation");
                IFormatProvider ifp = CultureInfo.InvariantCulture;

                writer.WriteStartElement("userid");
                writer.WriteString(gUserID.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("machineid");
                writer.WriteString(oMachineID.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("groupid");
                writer.WriteString(gGroupID.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("SalesRepID");
                writer.WriteString(this.SalesRepID.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("IntegrationID");
                writer.WriteString(this.IntegrationID);
                writer.WriteEndElement();

                writer.WriteStartElement("username");
                writer.WriteString(sUserName);
                writer.WriteEndElement();

                // Password, HashedPassword and Salt are written only when they are non-null. The
                // byte arrays are written as Base64 text.
                if (sPassword != null)
                {
                    writer.WriteStartElement("password");
                    writer.WriteString(sPassword);
                    writer.WriteEndElement();
                }

                if (btHashedPassword != null)
                {
                    writer.WriteStartElement("HashedPassword");
                    writer.WriteString(Convert.ToBase64String(btHashedPassword));
                    writer.WriteEndElement();
                }

                if (btSalt != null)
                {
                    writer.WriteStartElement("Salt");
                    writer.WriteString(Convert.ToBase64String(btSalt));
                    writer.WriteEndElement();
                }

                writer.WriteStartElement("email");
                writer.WriteString(sEmail);
                writer.WriteEndElement();
                if (this.SessionCookie != null)
                {
                    writer.WriteStartElement("SessionCookie");
                    // The session cookie's own serialization is wrapped in CDATA so that
                    // LoadSerialization reads it back as InnerText in one piece.
                    writer.WriteCData(this.SessionCookie.GetSerialization());
                    writer.WriteEndElement();
                }

                writer.WriteStartElement("securityxml");
                // These are written raw so the stored XML nests as real elements;
                // LoadSerialization reads them back through InnerXml. Each value must be
                // well-formed XML or an empty string.
                writer.WriteRaw(securityXML);
                writer.WriteEndElement();

                writer.WriteStartElement("quoteheaderconfigxml");
                writer.WriteRaw(quoteheaderconfigxml);
                writer.WriteEndElement();

                writer.WriteStartElement("projectsxml");
                writer.WriteRaw(sProjectsXML);
                writer.WriteEndElement();

                writer.WriteStartElement("configuratorsecurityxml");
                writer.WriteRaw(m_sConfiguratorSecurityXML);
                writer.WriteEndElement();

                writer.WriteStartElement("localmode");
                writer.WriteString(fLocalMode.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("manufacturer");
                writer.WriteString(bManufacturer.ToString());
                writer.WriteEndElement();

                // m_sCustom6 must not be null here. InitializeVariables sets it to an empty
                // string, and an empty value omits the element.
                if (m_sCustom6.Length > 0)
                {
                    writer.WriteStartElement("custom6");
                    writer.WriteString(m_sCustom6);
                    writer.WriteEndElement();
                }

                writer.WriteStartElement("minmarkuppct");
                // Invariant culture keeps the decimal point as "." regardless of server locale,
                // which LoadSerialization relies on.
                writer.WriteString(m_fMinMarkupPct.ToString(ifp));
                writer.WriteEndElement();

                writer.WriteStartElement("maxmarkuppct");
                writer.WriteString(m_fMaxMarkupPct.ToString(ifp));
                writer.WriteEndElement();

                writer.WriteStartElement("minmarkupamt");
                writer.WriteString(m_fMinMarkupAmt.ToString(ifp));
                writer.WriteEndElement();

                writer.WriteStartElement("maxmarkupamt");
                writer.WriteString(m_fMaxMarkupAmt.ToString(ifp));
                writer.WriteEndElement();

                writer.WriteStartElement("twostepmarkupamt");
                writer.WriteString(m_fTwoStepMarkupAmt.ToString(ifp));
                writer.WriteEndElement();

                writer.WriteStartElement("twostepmarkuppct");
                writer.WriteString(m_fTwoStepMarkupPct.ToString(ifp));
                writer.WriteEndElement();

                writer.WriteStartElement("lastupdate");
                writer.WriteString(lastupdate.ToString(ifp));
                writer.WriteEndElement();

                writer.WriteStartElement("lastmsgofthedayupdated");
                writer.WriteString(dtLastMsgOfTheDayUpdated.ToString(ifp));
                writer.WriteEndElement();

                writer.WriteStartElement("companyaddress1");
                writer.WriteString(this.CompanyAddress1);
                writer.WriteEndElement();

                writer.WriteStartElement("companyaddress2");
                writer.WriteString(this.CompanyAddress2);
                writer.WriteEndElement();

                writer.WriteStartElement("companyaddress3");
                writer.WriteString(this.CompanyAddress3);
                writer.WriteEndElement();

                writer.WriteStartElement("companycity");
                writer.WriteString(this.CompanyCity);
                writer.WriteEndElement();

                writer.WriteStartElement("companyemail");
                writer.WriteString(this.CompanyEmail);
                writer.WriteEndElement();

                writer.WriteStartElement("companyfax");
                writer.WriteString(this.CompanyFax);
                writer.WriteEndElement();

                writer.WriteStartElement("companyphone");
                writer.WriteString(this.CompanyPhone);
                writer.WriteEndElement();

                writer.WriteStartElement("companystate");
                writer.WriteString(this.CompanyState);
                writer.WriteEndElement();

                writer.WriteStartElement("companyzip");
                writer.WriteString(this.CompanyZip);
                writer.WriteEndElement();

                writer.WriteStartElement("userfullname");
                writer.WriteString(this.UserFullName);
                writer.WriteEndElement();

                writer.WriteStartElement("userfirstname");
                writer.WriteString(this.UserFirstName);
                writer.WriteEndElement();

                writer.WriteStartElement("userlastname");
                writer.WriteString(this.UserLastName);
                writer.WriteEndElement();

                writer.WriteStartElement("useraddress1");
                writer.WriteString(this.UserAddress1);
                writer.WriteEndElement();

                writer.WriteStartElement("useraddress2");
                writer.WriteString(this.UserAddress2);
                writer.WriteEndElement();

                writer.WriteStartElement("usercity");
                writer.WriteString(this.UserCity);
                writer.WriteEndElement();

                writer.WriteStartElement("userstate");
                writer.WriteString(this.UserState);
                writer.WriteEndElement();

                writer.WriteStartElement("userzip");
                writer.WriteString(m_sUserZip);
                writer.WriteEndElement();

                writer.WriteStartElement("userfax");
                writer.WriteString(m_sUserFax);
                writer.WriteEndElement();

                writer.WriteStartElement("userphone");
                writer.WriteString(m_sUserPhone);
                writer.WriteEndElement();

                writer.WriteStartElement("markupdisplaytype");
                writer.WriteString(System.Convert.ToInt32(this.eMarkupDisplayType).ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("passwordexpirationdate");
                writer.WriteString(m_dtPasswordExpirationDate.ToString("yyyy-MM-dd", ifp));
                writer.WriteEndElement();

                writer.WriteStartElement("AssociatedSalesRepIDs");
                foreach (Guid gRepID in SalesRepIDs)
                {
                    writer.WriteStartElement("AssociatedSalesRepID");
                    writer.WriteString(gRepID.ToString());
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();

                // The BrandIDs element is left out entirely when the list is empty.
                if (this.m_lBrandIDs.Count > 0)
                {
                    writer.WriteStartElement("BrandIDs");
                    foreach (int brandID in m_lBrandIDs)
                    {
                        writer.WriteStartElement("BrandID");
                        writer.WriteString(brandID.ToString());
                        writer.WriteEndElement();
                    }
                    writer.WriteEndElement();
                }

                // These write their own complete elements. The names must match the
                // "applicationpreferences" and "DataCacheOptions" cases in LoadSerialization.
                writer.WriteRaw(this.ApplicationPreferences.GetSerialization());
                writer.WriteRaw(this.CacheOptions.GetSerialization());

                writer.WriteStartElement("UserContext");
                writer.WriteString(this.UserContext.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("LicenseIDs");
                writer.WriteRaw(this.LicenseIDs.GetSerialization());
                writer.WriteEndElement();

                writer.WriteStartElement("TwoStep");
                writer.WriteString(this.TwoStep.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("CellPhoneNumber");
                writer.WriteString(this.CellPhoneNumber);
                writer.WriteEndElement();

                writer.WriteStartElement("ImpersonatedSession");
                writer.WriteString(this.ImpersonatedSession.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("SupportUserID");
                writer.WriteString(this.SupportUserID.ToString());
                writer.WriteEndElement();

                writer.WriteStartElement("SupportUserName");
                writer.WriteString(this.SupportUserName);
                writer.WriteEndElement();

                if (SupportUserPassword != null)
                {
                    writer.WriteStartElement("SupportUserPassword");
                    writer.WriteString(SupportUserPassword);
                    writer.WriteEndElement();
                }
                if (SupportUserSalt != null)
                {
                    writer.WriteStartElement("SupportUserSalt");
                    writer.WriteString(Convert.ToBase64String(SupportUserSalt));
                    writer.WriteEndElement();
                }

                if (SupportUserHashedPassword != null)
                {
                    writer.WriteStartElement("SupportUserHashedPassword");
                    writer.WriteString(Convert.ToBase64String(SupportUserHashedPassword));
                    writer.WriteEndElement();
                }

                writer.WriteStartElement("ManufacturerRestrictedClients");
                writer.WriteString(ManufacturerRestrictedClients.ToString(ifp));
                writer.WriteEndElement();

                writer.WriteEndElement();

                writer.Flush();
                writer.Close();
            }
            return sbResult.ToString();
        }

        /// <summary>
        /// Returns the value of the attribute at position Count. It returns an empty string when
        /// the node is null or has no attribute at that position.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            string sRet = "";

            if (node != null)
            {
                try
                {
                    sRet = node.Attributes.Item(Count).Value;
                }
                catch
                {
                    sRet = "";
                }
            }

            return sRet;
        }
        #endregion

        #region AWBinarySerialization Implementation
        protected override byte[] GetBinarySerialization(SerializationWriter writer,
            bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            throw new Exception("WHOOPS - implement binary serialization on me!");
        }

        protected override void LoadBinarySerialization(SerializationReader reader,
            bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            throw new Exception("WHOOPS - implement binary serialization on me!");
        }

        #endregion
        #region Private Methods

        /// <summary>
        /// Returns true as soon as the expression selects at least one node; the loop stops after
        /// the first match.
        /// </summary>
        private bool XPathQuery(System.Xml.XPath.XPathNavigator myXPathNavigator, string xpathexpr)
        {
            bool bFoundit = false;

            System.Xml.XPath.XPathNodeIterator myXPathIterator;

            System.Console.WriteLine("XPath query: " + xpathexpr);
            myXPathIterator = myXPathNavigator.Select(xpathexpr);

            while (myXPathIterator.MoveNext())
            {
                bFoundit = true;
                break;
            }

            return bFoundit;
        }

        /// <summary>
        /// Resets every profile field to its empty default. The view defaults are used only when
        /// InitAppPrefs is true, to build a new ApplicationPrefs. The security dictionary and the
        /// sales rep and brand lists are replaced with new empty instances.
        /// </summary>
        private void InitializeVariables(bool InitAppPrefs, QuoteTabs defaultStartTab, bool bAlwaysUseConfigDefaultTab, LineItemControlViews defaultLineView, bool showChildLines, int LineItemControlToolTipSize)
        {
            // A new or reset user starts in local mode.
            fLocalMode = true;
            sUserName = "";
            sPassword = "";
            sEmail = "";
            sProjectsXML = "";
            securityXML = "";
            m_sConfiguratorSecurityXML = "";
            quoteheaderconfigxml = "";
            bManufacturer = false;
            gGroupID = Guid.Empty;
            m_gSalesRepID = Guid.Empty;
            oAuth = new object();
            oProxy = new clsProxySettings();
            if (InitAppPrefs)
            {
                oPrefs = new ApplicationPrefs.ApplicationPrefs(defaultStartTab, bAlwaysUseConfigDefaultTab, defaultLineView, showChildLines, LineItemControlToolTipSize);
            }
            eMarkupDisplayType = MarkupDisplayTypes.Normal;
            m_alSecurityXML = new Dictionary<int, XmlDocument>();
            m_sCompanyName = "";
            m_sCompanyAddress1 = "";
            m_sCompanyAddress2 = "";
            m_sCompanyAddress3 = "";
            m_sCompanyCity = "";
            m_sCompanyState = "";
            m_sCompanyFax = "";
            m_sCompanyPhone = "";
            m_sCompanyZip = "";
            m_sCompanyEmail = "";
            m_sUserFullName = "";
            m_sUserFirstName = "";
            m_sUserLastName = "";
            m_sUserAddress1 = "";
            m_sUserAddress2 = "";
            m_sUserCity = "";
            m_sUserState = "";
            m_sUserZip = "";
            m_sUserFax = "";
            m_sUserPhone = "";
            m_gTwoStepCompanyID = Guid.Empty;
            m_gClientDefaultID = Guid.Empty;
            m_iStatus = 0;
            m_iBusinessSegmentDefaultID = 0;
            m_iWindowStoreDefaultID = 0;
            m_alSalesRepIDs = new List<Guid>();
            m_lBrandIDs = new List<int>();
            m_bEngineer = false;
            m_sCustom6 = "";
            m_oDataCachOptions = new DataCacheOptions();
            m_eUserContext = UserContexts.Production;
            // This goes through the property, so LicenseIDs is never null after initialization.
            LicenseIDs = new NameValue.clsNameValueList();
            this.TwoStep = false;
            this.CellPhoneNumber = string.Empty;
            ManufacturerRestrictedClients = false;
            IsFavoriteLocalDataUpToDate = false;
        }
        #endregion

        /// <summary>
        /// This is a shallow copy. Application preferences, proxy settings, the session cookie,
        /// cache options, the security dictionary, the brand, sales rep and parent branch lists,
        /// and LimitedActionsInfo are shared with the source object. Only LicenseIDs is cloned.
        /// </summary>
        public clsUser Clone()
        {
            // The constructor builds fresh preferences, but they are replaced straight away by the
            // source's instance.
            clsUser retUser = new clsUser
            {
                ApplicationPreferences = this.ApplicationPreferences,
                AuthenticateObject = this.AuthenticateObject,
                BrandIDs = this.BrandIDs,
                BusinessSegmentDefaultID = this.BusinessSegmentDefaultID,
                CacheOptions = this.CacheOptions,
                ClientDefaultID = this.ClientDefaultID,
                CompanyAddress1 = this.CompanyAddress1,
                CompanyAddress2 = this.CompanyAddress2,
                CompanyAddress3 = this.CompanyAddress3,
                CompanyCity = this.CompanyCity,
                CompanyEmail = this.CompanyEmail,
                CompanyFax = this.CompanyFax,
                CompanyName = this.CompanyName,
                CompanyPhone = this.CompanyPhone,
                CompanyState = this.CompanyState,
                CompanyZip = this.CompanyZip
            };
            // The XML properties are copied only when non-empty, so the new user keeps its empty
            // defaults instead of running the setters with empty values.
            if (this.ConfiguratorSecurityXML != null && this.ConfiguratorSecurityXML != "")
            {
                retUser.ConfiguratorSecurityXML = this.ConfiguratorSecurityXML;
            }
            retUser.Custom6 = this.Custom6;
            retUser.Email = this.Email;
            retUser.Engineer = this.Engineer;
            retUser.GroupID = this.GroupID;
            retUser.LastMsgOfTheDayUpdated = this.LastMsgOfTheDayUpdated;
            retUser.LastUpdate = this.LastUpdate;
            retUser.LocalMode = this.LocalMode;
            retUser.PerformanceProfile = PerformanceProfile;
            retUser.MachineID = this.MachineID;
            retUser.Manufacturer = this.Manufacturer;
            retUser.MarkupDisplayType = this.MarkupDisplayType;
            retUser.MaxMarkupAmt = this.MaxMarkupAmt;
            retUser.MaxMarkupPct = this.MaxMarkupPct;
            retUser.MinMarkupAmt = this.MinMarkupAmt;
            retUser.MinMarkupPct = this.MinMarkupPct;
            retUser.ParentBranchDefault = this.ParentBranchDefault;
            retUser.ParentBranchList = this.ParentBranchList;
            retUser.IntegrationID = this.IntegrationID;
            retUser.Password = this.Password;
            retUser.PasswordExpirationDate = this.PasswordExpirationDate;
            if (this.ProjectsXML != null && this.ProjectsXML != "")
            {
                // Because the preferences object is shared, this setter also writes the same
                // ProjectsXML into the source user's preferences.
                retUser.ProjectsXML = this.ProjectsXML;
            }
            retUser.ProxySettings = this.ProxySettings;
            retUser.QuoteHeaderConfigXML = this.QuoteHeaderConfigXML;
            retUser.RemoteSQLServerID = this.RemoteSQLServerID;
            retUser.SalesRepID = this.SalesRepID;
            retUser.SalesRepIDs = this.SalesRepIDs;
            if (this.SecurityXML != null && this.SecurityXML != "")
            {
                // This setter adds a vendor-0 entry to the new user's dictionary. That dictionary
                // is then replaced by the shared one from the source a few lines below.
                retUser.SecurityXML = this.SecurityXML;
            }
            retUser.SessionCookie = this.SessionCookie;
            retUser.TwoStepMarkupAmt = this.TwoStepMarkupAmt;
            retUser.TwoStepMarkupPct = this.TwoStepMarkupPct;
            retUser.UserAddress1 = this.UserAddress1;
            retUser.UserAddress2 = this.UserAddress2;
            retUser.UserCity = this.UserCity;
            retUser.UserFax = this.UserFax;
            retUser.UserFirstName = this.UserFirstName;
            retUser.UserFullName = this.UserFullName;
            retUser.UserID = this.UserID;
            retUser.UserLastName = this.UserLastName;
            retUser.UserName = this.UserName;
            retUser.UserPhone = this.UserPhone;
            retUser.UserState = this.UserState;
            retUser.UserStatus = this.UserStatus;
            retUser.UserZip = this.UserZip;
            retUser.WindowStoreDefaultID = this.WindowStoreDefaultID;
            retUser.m_alSecurityXML = this.m_alSecurityXML;
            retUser.UserContext = this.UserContext;
            retUser.LicenseIDs = (NameValue.clsNameValueList)this.LicenseIDs.Clone();
            retUser.TwoStep = this.TwoStep;
            retUser.CellPhoneNumber = CellPhoneNumber;
            retUser.LimitedActionsInfo = LimitedActionsInfo;
            retUser.CustomerSystemUserFirstName = this.CustomerSystemUserFirstName;
            retUser.CustomerSystemUserLastName = this.CustomerSystemUserLastName;
            retUser.CustomerSystemUserID = this.CustomerSystemUserID;
            retUser.CustomerSystemUserRole = this.CustomerSystemUserRole;
            retUser.LimitedActionsInfo = this.LimitedActionsInfo;
            retUser.ImpersonatedSession = this.ImpersonatedSession;
            retUser.SupportUserID = this.SupportUserID;
            retUser.SupportUserName = this.SupportUserName;
            retUser.SupportUserPassword = this.SupportUserPassword;
            retUser.ManufacturerRestrictedClients = this.ManufacturerRestrictedClients;
            retUser.IsFavoriteLocalDataUpToDate = this.IsFavoriteLocalDataUpToDate;
            retUser.Salt = this.Salt;
            retUser.HashedPassword = this.HashedPassword;
            retUser.SupportUserSalt = this.SupportUserSalt;
            retUser.SupportUserHashedPassword = this.SupportUserHashedPassword;

            return retUser;
        }

        /// <summary>
        /// Adds to PermissionList each distinct non-empty security value from the item table that
        /// the user passes ValidateSecurity for. Each value is quoted, ready for an SQL IN list.
        /// ItemType 1 to 4 selects the table, and type 2 reads the SecuritySetting column instead
        /// of Security.
        /// </summary>
        public static void GetUserPermissionsRelevantToCalnovioObjectSecurity(User.clsUser User, SqlConnection oConnection, int? ReportType, int ItemType, List<string> PermissionList, int? CommandTimeout)
        {
            string ItemTableName = string.Empty;
            string ItemColumnName = "Security";

            switch (ItemType)
            {
                case 1:
                    ItemTableName = "WorkOrderViews";
                    break;
                case 2:
                    ItemTableName = "MasterSchedules";
                    ItemColumnName = "SecuritySetting";
                    break;
                case 3:
                    ItemTableName = "SchedulerActiveReports";
                    break;
                case 4:
                    ItemTableName = "DefaultReports";
                    break;
            }

            using (SqlCommand oCommand = oConnection.CreateCommand())
            {
                if (CommandTimeout != null)
                    oCommand.CommandTimeout = CommandTimeout.Value;

                string SQLQuery = "SELECT DISTINCT " + ItemColumnName + " FROM " + ItemTableName + " WHERE (" + ItemColumnName + " IS NOT NULL AND LEN(" + ItemColumnName + ") > 0)";
                // The report-type filter applies only when a specific type is requested;
                // AllReports and null return values for every report type.
                if (ReportType != null && ReportType != (int)ZALDETIA.CommonLibrary.ReportingSubModules.AllReports)
                {
                    SQLQuery += " AND ReportType = @ReportType";
                    oCommand.Parameters.AddWithValue("@ReportType", System.Convert.ToInt32(ReportType));
                }

                oCommand.CommandText = SQLQuery;

                using (SqlDataReader SQLReader = oCommand.ExecuteReader())
                {
                    while (SQLReader.Read())
                    {
                        string SecurityValue = SQLReader[0].ToString();
                        // This checks against the master security document, vendor 0, with denial
                        // as the default.
                        if (User.ValidateSecurity(SecurityValue))
                        {
                            // Single quotes are doubled and the value is wrapped in quotes so it
                            // can be joined straight into the IN list built by
                            // GetAvailableCalnovioObjectSecurityClause. For example, O'Brien
                            // becomes 'O''Brien'.
                            PermissionList.Add("'" + SecurityValue.Replace("'", "''") + "'");
                        }
                    }
                }
            }
            // The list is sorted so the same set of permissions always produces the same list
            // text.
            PermissionList.Sort();
        }

        public static string GetAvailableCalnovioObjectSecurityClause(string ObjectTableAlias, int ItemType, List<string> ValidUserSecurityPermissions, bool SecurityColumnExists)
        {
            string ItemIDColumnName = string.Empty;
            string ObjectIDColumnName = string.Empty;
            string ItemColumnName = "Security";

            // ItemType must use the same numbering as
            // GetUserPermissionsRelevantToCalnovioObjectSecurity, so that the ID columns match
            // the table queried there.
            switch (ItemType)
            {
                case 1:
                    ItemIDColumnName = "ItemViewID";
                    ObjectIDColumnName = "ViewID";
                    break;
                case 2:
                    ItemIDColumnName = "ItemMasterScheduleID";
                    ObjectIDColumnName = "MasterScheduleID";
                    ItemColumnName = "SecuritySetting";
                    break;
                case 3:
                    ItemIDColumnName = "ItemReportID";
                    ObjectIDColumnName = "ReportID";
                    break;
                case 4:
                    ItemIDColumnName = "ItemDefaultReportID";
                    ObjectIDColumnName = "ReportID";
                    break;
            }

            // If the table has no security column, the second case always passes ("1=1") and the
            // third case never does ("1=0"). When the permission list is empty, "''" keeps the IN
            // list valid SQL; blank security values are already handled by the second case.
            return
                "(" +
                    "(" +
                        ObjectTableAlias + ".AvailableUsers IS NOT NULL AND " +
                        ObjectTableAlias + ".AvailableUsers <> 0 AND " +
                        "EXISTS " +
                            "(" +
                            "SELECT 1 " +
                                "FROM ItemsToUsers ITU " +
                                    "WHERE ITU.ItemType = " + System.Convert.ToInt32(ItemType).ToString() +
                                        " AND " + ObjectTableAlias + "." + ObjectIDColumnName + " = ITU." + ItemIDColumnName +
                                        " AND ITU.UserID = @UserID" +
                            ")" +
                    ") OR (" +
                        "(" + ObjectTableAlias + ".AvailableUsers IS NULL OR " + ObjectTableAlias + ".AvailableUsers = 0)" +
                        " AND " +
                        "(" +
                        (SecurityColumnExists
                            ? (ObjectTableAlias + ".[" + ItemColumnName + "] IS NULL OR LEN(" + ObjectTableAlias + ".[" + ItemColumnName + "]) = 0")
                            : "1=1") +
                        ")" +
                    ") OR (" +
                        (SecurityColumnExists
                            ? (ObjectTableAlias + ".[" + ItemColumnName + "] IS NOT NULL AND LEN(" + ObjectTableAlias + ".[" + ItemColumnName + "]) > 0 AND " +
                                ObjectTableAlias + ".[" + ItemColumnName + "] IN (" + ((ValidUserSecurityPermissions.Count > 0) ? string.Join(",", ValidUserSecurityPermissions.ToArray()) : "''") + ")")
                            : "1=0") +
                    ")" +
                ")";
        }

        /// <summary>
        /// Returns the SQL for the user authentication check
        /// </summary>
        /// <param name="CheckPassword">Specifies whether to include a check of the user's password in the where statement</param>
        /// <param name="FindUserByName">Specifies whether the WHERE clause should use the username (TRUE) or userID (FALSE)</param>
        /// <param name="CaseSensitiveUserName">Specifies whether case indicative when FindUserByName is true.</param>
        /// <param name="ColumnList">Specifies the list of columns to return</param>
        /// <returns>The SQL</returns>
        public static string GetAuthenticationSQL(bool CheckPassword, bool FindUserByName, bool CaseSensitiveUserName, string ColumnList)
        {
            // Builds a SELECT from Users that filters by either @UserName or @UserID, and
            // optionally by @HashedPassword as well. The caller supplies those parameters.
            // ColumnList is inserted into the SQL exactly as given.
            System.Text.StringBuilder sbSQL = new System.Text.StringBuilder();

            sbSQL.Append("SELECT ");
            sbSQL.Append(ColumnList);
            sbSQL.Append(" FROM Users WHERE ");

            if (FindUserByName)
            {
                sbSQL.Append("UserName");
                // The case-sensitive collation makes the comparison of "Admin" and "admin" fail
                // even when the column's default collation ignores case.
                if (CaseSensitiveUserName)
                {
                    // MIC-4222 - Avoid index to enforce case-sensitiveness
                    sbSQL.Append(" COLLATE Latin1_General_CS_AS");
                }
                sbSQL.Append(" = @UserName");
            }
            else
            {
                sbSQL.Append("UserID = @UserID");
            }

            if (CheckPassword)
            {
                // The password check compares stored hashes, so the caller must hash the entered
                // password with the user's salt before binding @HashedPassword.
                sbSQL.Append(" AND HashedPassword");
                sbSQL.Append(" = @HashedPassword");
            }

            return sbSQL.ToString();
        }
    }
}
