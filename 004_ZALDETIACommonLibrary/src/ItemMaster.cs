// ItemMaster, used by the BOM viewer, which looks a part's item master record up by code for its description and
// unit of measure.
namespace ZALDETIA.CommonLibrary
{
    public class ItemMaster
    {
        public string Code { get; set; }
        public string Description { get; set; }
        public string UOM { get; set; }
    }
}
