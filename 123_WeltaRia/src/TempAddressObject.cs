/*
 * Holds one address and its contact details as plain strings, with no validation or formatting. A
 * new object starts with every field empty. Initialize then overwrites twelve of them in one call,
 * while MobilePhone and Email can be set only through their properties. Each property reads and
 * writes its backing field directly.
 */
using System.Windows.Forms;
using System.Data.OleDb;


using ZALDETIA.ApplicationObject;


using ZALDETIA.ApplicationPrefs;


namespace WeltaRia
{
    /// <summary>
    /// Summary description for TempAddressObject.
    /// </summary>
    public class TempAddressObject
    {
        /// <summary>
        /// Backing fields for the properties below. None is null after construction unless a caller
        /// assigns null.
        /// </summary>
        private string m_sName;
        private string m_sAddress1;
        private string m_sAddress2;
        private string m_sAddress3;
        private string m_sCity;
        private string m_sState;
        private string m_sZip;
        private string m_sCounty;
        private string m_sCountry;
        private string m_sPhone;
        private string m_sMobilePhone;
        private string m_sEmail;
        private string m_sFax;
        private string m_sInstructions;

        /// <summary>
        /// Starts every field as an empty string, so reads before any assignment return an empty
        /// value rather than null.
        /// </summary>
        public TempAddressObject()
		{
            m_sName = "";
			m_sAddress1	= "";
			m_sAddress2	= "";
			m_sAddress3	= "";
			m_sCity		= "";
            m_sState = "";
			m_sZip		= "";
			m_sCounty	= "";
			m_sCountry	= "";
			m_sPhone	= "";
            m_sMobilePhone = string.Empty;
            m_sEmail = string.Empty;
			m_sFax		= "";	
			m_sInstructions		= "";
		}
		/// <summary>
		/// Copies each argument straight into its field with no trimming or null check, so a null
		/// argument is stored as null. MobilePhone and Email keep whatever value they had, which is
		/// empty on a fresh object.
		/// </summary>
		public void Initialize( string Name, string Address1, string Address2, string Address3, string City,  
                             string State, string Zip,  string County,  string Country, string Phone, 
                              string Fax, string Instructions ) 
		{
            m_sName = Name;
			m_sAddress1 = Address1;
			m_sAddress2	= Address2;
			m_sAddress3	= Address3;
			m_sCity = City;
            m_sState = State;
			m_sZip = Zip;
			m_sCounty = County;
			m_sCountry	= Country;
			m_sPhone	= Phone;
			m_sFax = Fax;			
			m_sInstructions	= Instructions;
		}
        /// <summary>
        /// Like every property here, Name stores and returns the value unchanged and does no
        /// validation.
        /// </summary>
        public string Name
        {
            set { m_sName = value; }
            get { return m_sName ; }
        }
        public string Address1
        {
            set { m_sAddress1 = value; }
            get { return m_sAddress1 ; }
        }
        public string Address2
        {
            set { m_sAddress2 = value; }
            get { return m_sAddress2 ; }
        }

        public string Address3
        {
            set { m_sAddress3 = value; }
            get { return m_sAddress3 ; }
        }

        public string City
        {
            set { m_sCity = value; }
            get { return m_sCity; }
        }
        public string State
        {
            set { m_sState = value; }
            get { return m_sState ; }
        }
        public string Zip
        {
            set { m_sZip = value; }
            get { return m_sZip; }
        }
        public string County
        {
            set { m_sCounty = value; }
            get { return m_sCounty; }
        }
        public string Country
        {
            set { m_sCountry = value; }
            get { return m_sCountry ; }
        }
        public string Phone
        {
            set { m_sPhone = value; }
            get { return m_sPhone ; }
        }
        /// <summary>
        /// Initialize does not touch this field, so set it here, before or after calling
        /// Initialize.
        /// </summary>
        public string MobilePhone
        {
            set { m_sMobilePhone = value; }
            get { return m_sMobilePhone ; }
        }
        /// <summary>
        /// Initialize does not cover this field either, so it must be assigned directly.
        /// </summary>
        public string Email
        {
            set { m_sEmail = value; }
            get { return m_sEmail; }
        }
        public string Fax
        {
            set { m_sFax = value; }
            get { return m_sFax ; }
        }

        /// <summary>
        /// Accepts any string, including null, like the other properties.
        /// </summary>
        public string Instructions
        {
            set { m_sInstructions = value; }
            get { return m_sInstructions ; }
        }
    }
}
