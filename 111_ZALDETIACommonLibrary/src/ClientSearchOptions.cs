// ClientSearchOptions, used by 055 ARemoteDataAccessSQL and 121.
namespace ZALDETIA.CommonLibrary
{
    public class ClientSearchOptions
    {

        /// <summary>
        /// Both forms come from the shared XmlPropertySerialization helper, which is handed this
        /// whole instance.
        /// </summary>
        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this);
        }
        public string BillToSearchString { get; set; }
        public string ExtraField4SearchString { get; set; }
        public byte[] GetBinarySerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(this); }
        public string IntegrationIDSearchString { get; set; }
        public bool IsManufacturer { get; set; }
        public string NameSearchString { get; set; }
        public bool OnlyParentClients { get; set; }
        /// <summary>
        /// Left unset, this holds Guid.Empty, the default of a Guid property, as does UserID.
        /// </summary>
        public System.Guid RestrictByParentClient { get; set; }
        public System.Guid UserID { get; set; }
    }
}
