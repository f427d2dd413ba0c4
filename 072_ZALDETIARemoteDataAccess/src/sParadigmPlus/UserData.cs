// The user record of the SecureServices web service as its proxy gives it (the generated reference file that held it is
// missing): the fields the data access reads and sets, with the types it uses them as.
namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class UserData {
        /// <summary>
        /// XmlSerializer writes an array field as a wrapper element with one child per entry. A
        /// null array is left out of the message, while an empty one goes out as an empty wrapper
        /// and comes back as a zero-length array, so a receiver can tell the two apart.
        /// </summary>
        public int[] BrandIDs;
        public int BusinessSegmentDefaultID;
        public string CellPhoneNumber;
        public string CompanyAddress1;
        public string CompanyAddress2;
        public string CompanyAddress3;
        public string CompanyCity;
        public string CompanyEmail;
        public string CompanyFax;
        public string CompanyName;
        public string CompanyPhone;
        public string CompanyState;
        public string CompanyZip;
        public string Custom6;
        public string Email;
        public System.Guid GroupID;
        public string IntegrationID;
        public System.DateTime LastUpdate;
        /// <summary>
        /// LicenseKeys and LicenseValues are two independent arrays: nothing in this type keeps
        /// their lengths or their order matched.
        /// </summary>
        public string[] LicenseKeys;
        public string[] LicenseValues;
        public System.Guid m_gClientDefaultID;
        public System.Guid MachineID;
        public bool Manufacturer;
        public bool ManufacturerRestrictedClients;
        /// <summary>
        /// Enums cross the wire by member name, so a name the receiving enum lacks makes
        /// deserialization throw rather than fall back to a default. The same holds for UserContext
        /// below.
        /// </summary>
        public ZALDETIA.User.MarkupDisplayTypes MarkupDisplayType;
        public float MaxMarkupAmt;
        public float MaxMarkupPct;
        public float MinMarkupAmt;
        public float MinMarkupPct;
        public string Password;
        public System.DateTime PasswordExpirationDate;
        /// <summary>
        /// An XML payload held in a string field travels as escaped text inside one element, not as
        /// nested elements; the same is true of SecurityXML.
        /// </summary>
        public string QuoteHeaderConfigXML;
        public int RemoteSQLServerID;
        public System.Guid SalesRepID;
        public System.Guid[] SalesRepIDs;
        public string SecurityXML;
        public string SessionID;
        public float TwoStepMarkupAmt;
        public float TwoStepMarkupPct;
        public string UserAddress1;
        public string UserAddress2;
        public string UserCity;
        public ZALDETIA.CommonLibrary.UserContexts UserContext;
        public string UserFax;
        public string UserFirstName;
        public string UserFullName;
        public System.Guid UserID;
        public string UserLastName;
        public string UserName;
        public string UserPhone;
        public string UserState;
        public string UserZip;
        public int WindowStoreDefaultID;
    }
}
