/*
 * Tells a normal product group (0) from a node (1).
 */
namespace ZALDETIA.CommonLibrary.ProductGroups
{
    public enum ProductGroupTypes
    {
        Normal,
        Node
    }
}
