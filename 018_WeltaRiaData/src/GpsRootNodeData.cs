
/*
 * Groups a nomenclature version with its product tree list and a flag, false by default, that
 * records whether mappings were created.
 */
namespace WeltaRia.Data
{
    public class GpsRootNodeData
    {
        public NomenclatureVersion Version { get; set; }
        public TreeNodeList BrandProductTrees { get; set; }
        public bool MappingsHaveBeenCreated { get; set; } = false;
    }
}
