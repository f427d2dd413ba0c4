// PostalCode, used by 106's search of the PostalCodeMaster table.
namespace ZALDETIA.CommonLibrary
{
    public class PostalCode
    {
        public string Code { get; set; } = string.Empty;
        public string City { get; set; } = string.Empty;
        public string County { get; set; } = string.Empty;
        public string StateProv { get; set; } = string.Empty;
        public string Country { get; set; } = string.Empty;
    }
}
