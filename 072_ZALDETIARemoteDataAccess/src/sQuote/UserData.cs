// The user record of the QuoteService web service as its proxy gives it (the generated reference file that held it is
// missing): the fields the data access reads and sets, with the types it uses them as.
namespace ZALDETIA.RemoteDataAccess.sQuote {
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class UserData {
        public System.Guid GroupID;
        public System.DateTime LastUpdate;
        public bool Manufacturer;
        public float MaxMarkupAmt;
        public float MaxMarkupPct;
        public float MinMarkupAmt;
        public float MinMarkupPct;
        public string Password;
        public string QuoteHeaderConfigXML;
        public string SecurityXML;
        public System.Guid UserID;
        public string UserName;
    }
}
