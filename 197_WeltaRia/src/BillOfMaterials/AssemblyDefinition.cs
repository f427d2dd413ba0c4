/*
 * Holds one assembly's definition: the constructor copies each argument into a property, and every
 * setter is private with no other writer in the class, so the values stay as constructed.
 */
using ZALDETIA.CommonLibrary;

namespace WeltaRia.BillOfMaterials
{
    public class AssemblyDefinition
    {
        public AssemblyDefinition(int id, string name, int order, BomAssemblyTypes assemblyType, bool? specialOrder, bool? purchased, int? parentAssemblyID)
        {
            ID = id;
            Name = name;
            Order = order;
            AssemblyType = assemblyType;
            SpecialOrder = specialOrder;
            Purchased = purchased;
            ParentAssemblyID = parentAssemblyID;
        }

        public int ID { get; private set; }

        public string Name { get; private set; }

        public int Order { get; private set; }

        public BomAssemblyTypes AssemblyType { get; private set; }

        /// <summary>
        /// SpecialOrder and Purchased are nullable, so each may be unset as well as true or false.
        /// </summary>
        public bool? SpecialOrder { get; private set; }

        public bool? Purchased { get; private set; }

        public int? ParentAssemblyID { get; private set; }
    }
}
