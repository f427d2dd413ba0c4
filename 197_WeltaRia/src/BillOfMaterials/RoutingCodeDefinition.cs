/*
 * Holds one routing code with its ID and order, set by the constructor and exposed through
 * privately settable properties.
 */
namespace WeltaRia.BillOfMaterials
{
    public class RoutingCodeDefinition
    {
        public RoutingCodeDefinition(int id, string code, int order)
        {
            ID = id;
            Code = code;
            Order = order;
        }

        public int ID { get; private set; }

        public string Code { get; private set; }

        public int Order { get; private set; }
    }
}
