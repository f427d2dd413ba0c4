/*
 * Holds one part's definition: ID, name and order plus nullable SpecialOrder and Purchased flags,
 * which may be unset as well as true or false; all are set once by the constructor.
 */
namespace WeltaRia.BillOfMaterials
{
    public class PartDefinition
    {
        public PartDefinition(int id, string name, int order, bool? specialOrder, bool? purchased)
        {
            ID = id;
            Name = name;
            Order = order;
            SpecialOrder = specialOrder;
            Purchased = purchased;
        }

        public int ID { get; private set; }

        public string Name { get; private set; }

        public int Order { get; private set; }

        public bool? SpecialOrder { get; private set; }

        public bool? Purchased { get; private set; }
    }
}
